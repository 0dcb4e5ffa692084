Public Class ClasseAnalisaExpressao

    ''' <summary>
    ''' This is raised for any name that is not a built-in function or date part. ObtemValorVariavel
    ''' shows how Valor and TipoIdentificador are read back.
    ''' </summary>
    Public Event Identificador(ByVal NomeIdentificador As String, ByRef Valor As Object, ByVal TipoIdentificador As enumTipoToken)
    Public Event Erro(ByVal MotivoErro As String)

    Private m_Expressao As String
    Private m_Resultado As Object
    Private Const Simbolos As String = "+-*/^()"
    Public MensagemErro As String

    Public Enum enumTipoToken
        eTipoTokenOperadorAritmetico
        eTipoTokenOperadorBooleano
        eTipoTokenOperadorLogico
        eTipoTokenFuncao
        eTipoTokenVariavel
        eTipoTokenCampoTabela
        eTipoTokenConstanteNumerica
        eTipoTokenConstanteString
        eTipoTokenExpressao
        eTipoTokenNaoIndentificado
        eTipoTokenErro
        ' Shorter names 006's ClasseDataAccess uses
        eStringTok = eTipoTokenConstanteString
        eNumericoTok = eTipoTokenConstanteNumerica
        eOperadorTok = eTipoTokenOperadorAritmetico
        eErroTok = eTipoTokenErro
    End Enum

    ''' <summary>
    ''' This resets MensagemErro, which only an unsupported operator or function fills.
    ''' RetornoExpressao receives eTipoTokenErro when evaluation failed.
    ''' </summary>
    Public Function CalculaValorExpressao(ByVal Expressao As String, Optional ByRef RetornoExpressao As enumTipoToken = enumTipoToken.eTipoTokenNaoIndentificado) As Object
        MensagemErro = ""
        m_Resultado = AnalisaExpressao(Expressao, RetornoExpressao)
        m_Expressao = Expressao
        Return m_Resultado
    End Function

    Private Function AnalisaExpressao(ByVal VExpressao As String, Optional ByRef TipoExpressao As enumTipoToken = enumTipoToken.eTipoTokenNaoIndentificado) As Object
        ' A statement that raises an error is skipped and evaluation goes on, so a failing
        ' conversion leaves its target unchanged instead of throwing.
        On Error Resume Next

        Dim Primeiro As String
        Dim Pos As Integer
        Dim Resultado As Object
        Dim Op As String
        Dim MaisDe1 As Boolean
        Dim Proximo As String
        Dim TipoToken As enumTipoToken
        Dim TipoToken2 As enumTipoToken

        Pos = 1
        MaisDe1 = True

        'Obter primeiro parametro da expressao
        'Se o primeiro parametro for uma função ou variavel, obter o valor dela (e armazenar em Primeiro)
        Primeiro = GetNextToken(Pos, VExpressao, , TipoToken)

        ' The token keeps both parentheses and Mid strips them, so "(1+2)" becomes "1+2".
        If Left(Primeiro, 1) = "(" Then
            'Efetuar a análise da primeira expressao, que esta entre parentesis
            Primeiro = Trim(Str(AnalisaExpressao(Mid(Primeiro, 2, Len(Primeiro) - 2), TipoToken)))
        ElseIf TipoToken = enumTipoToken.eTipoTokenFuncao Or TipoToken = enumTipoToken.eTipoTokenVariavel Then
            Primeiro = ObtemValorVariavel(Primeiro, TipoToken)
        End If
        ' This is set by a failing parenthesised operand or by an Identificador handler that
        ' returns eTipoTokenErro.
        If TipoToken = enumTipoToken.eTipoTokenErro Then
            TipoExpressao = enumTipoToken.eTipoTokenErro
            Exit Function
        End If

        'Obter o operador binario cujo resultado Resultado+Proximo será obtido
        Op = GetNextToken(Pos, VExpressao, , TipoToken2, enumTipoToken.eTipoTokenOperadorAritmetico)

        If Op = "" Then
            TipoExpressao = TipoToken
            'Não ha operador. Final da analise da expressao. Retornar "Primeiro"
            'Aqui so deve cair se o primeiro elemento da expressao for uma funçao e nao houver nada após a função
            If TipoToken = enumTipoToken.eTipoTokenConstanteNumerica Then
                Resultado = Val(Primeiro)
            Else
                Resultado = Primeiro
            End If
        Else
            ' Only *, / and comparison operators take just the next token as the right operand. +,
            ' -, ^, AND, OR, or any operator followed directly by "(" take the value of the whole
            ' rest of the expression. So 1+2*3 gives 1+(2*3) = 7, and 2*3+1 gives 6, after which
            ' "6+1" is parsed again to give 7. After -, the + and - operators of that rest are
            ' inverted first, so 5-2-1 gives 5-(2+1).
            If (Op = "*" Or Op = "/" Or TipoToken2 = enumTipoToken.eTipoTokenOperadorLogico) And Mid(VExpressao, Pos, 1) <> "(" Then
                'Operadores com precedência sobre adição e subtração, obter próximo token para ser o operando
                Proximo = GetNextToken(Pos, VExpressao, , TipoToken2)
                If TipoToken2 = enumTipoToken.eTipoTokenFuncao Or TipoToken2 = enumTipoToken.eTipoTokenVariavel Then
                    Proximo = ObtemValorVariavel(Proximo, TipoToken2)
                    If TipoToken2 = enumTipoToken.eTipoTokenErro Then
                        TipoExpressao = enumTipoToken.eTipoTokenErro
                        Exit Function
                    End If
                End If
            Else
                'Usuario delimitou expressao com parenteses. Obter conteudo do parentesis e calcular valor.
                Dim ProxPar
                If Op = "-" Then
                    ProxPar = AnalisaExpressao(InverteSinais(Mid(VExpressao, Pos)), TipoToken2)
                Else
                    ProxPar = AnalisaExpressao(Mid(VExpressao, Pos), TipoToken2)
                End If
                If TipoToken2 = enumTipoToken.eTipoTokenErro Then
                    TipoExpressao = enumTipoToken.eTipoTokenErro
                    Exit Function
                End If
                'Se proximo operando é operador booleano: Converter para Integer com valor VBTrue ou VBFalse
                If TipoToken2 = enumTipoToken.eTipoTokenOperadorLogico Then
                    Proximo = CInt(ProxPar)
                ElseIf TipoToken2 = enumTipoToken.eTipoTokenConstanteNumerica Then
                    Proximo = Trim(Str(ProxPar))
                Else
                    Proximo = ProxPar
                End If
                ' The recursive call consumed the rest of the string, so there is nothing left to
                ' chain.
                MaisDe1 = False
            End If

            TipoExpressao = enumTipoToken.eTipoTokenExpressao

            'Realizar o operação especificado com Op, que relaciona Primeiro e Proximo
            Select Case UCase(Op)
                Case "+" 'concatenar (se operando forem Strings) ou adicionar (se operandos forem numericos)
                    If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                        Resultado = Primeiro & Proximo
                    Else
                        Resultado = Val(Primeiro) + Val(Proximo)
                    End If
                Case "-"
                    Resultado = Val(Primeiro) - Val(Proximo)
                Case "*"
                    Resultado = Val(Primeiro) * Val(Proximo)
                Case "/"
                    ' Val returns Double, so dividing by zero gives Infinity or NaN rather than an
                    ' error.
                    Resultado = Val(Primeiro) / Val(Proximo)
                Case "^"
                    Resultado = Val(Primeiro) ^ Val(Proximo)
                Case Else 'Operador Logico
                    TipoExpressao = enumTipoToken.eTipoTokenOperadorLogico
                    Select Case UCase(Op)
                        Case "=" 'Equal
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                'Se um dos componentes de comparacao for String, como otimizacao permitir que
                                'o outro componente tb seja interpretado como String sem dar erro de conversão
                                Resultado = Primeiro Like Proximo & "*"
                            ElseIf IsNumeric(Primeiro) And IsNumeric(Proximo) Then
                                Resultado = (Val(Primeiro) = Val(Proximo))
                            Else
                                Resultado = (Primeiro = Proximo)
                            End If
                        Case "<>" 'Not equal
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                Resultado = (Primeiro <> Proximo)
                            ElseIf IsNumeric(Primeiro) And IsNumeric(Proximo) Then
                                Resultado = (Val(Primeiro) <> Val(Proximo))
                            Else
                                Resultado = (Primeiro <> Proximo)
                            End If
                        Case ">" 'Greater
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                Resultado = (Primeiro > Proximo)
                            Else
                                Resultado = (Val(Primeiro) > Val(Proximo))
                            End If
                        Case "<" 'Less
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                Resultado = (Primeiro < Proximo)
                            Else
                                Resultado = (Val(Primeiro) < Val(Proximo))
                            End If
                        Case ">=", "=>" 'Greater or equal
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                Resultado = (Primeiro >= Proximo)
                            Else
                                Resultado = (Val(Primeiro) >= Val(Proximo))
                            End If
                        Case "<=", "=<" 'Less or equal
                            If TipoToken = enumTipoToken.eTipoTokenConstanteString Or TipoToken2 = enumTipoToken.eTipoTokenConstanteString Then
                                Resultado = (Primeiro <= Proximo)
                            Else
                                Resultado = (Val(Primeiro) <= Val(Proximo))
                            End If
                        Case "LIKE"
                            Resultado = Primeiro Like Proximo
                        Case "AND" 'Operador Logico Bitwise
                            ' Comparison results arrive here as -1 or 0, so bitwise And/Or on them
                            ' acts as logical And/Or. Other numbers combine bit by bit, e.g. 6 AND
                            ' 3 = 2.
                            Resultado = CLng(Val(Primeiro)) And CLng(Val(Proximo))
                        Case "OR" 'Operador Logico Bitwise
                            Resultado = CLng(Val(Primeiro)) Or CLng(Val(Proximo))
                        Case Else
                            MensagemErro = "Operador '" & Op & "' não é suportado"
                            RaiseEvent Erro(MensagemErro)
                            TipoExpressao = enumTipoToken.eTipoTokenErro
                            Exit Function
                    End Select
            End Select
        End If

        'Continuar analise obtendo o proximo token e efetuando calculo ate que nao existam mais tokens operando/operador
        'Ex: 1+2-3...
        If MaisDe1 Then
            Op = GetNextToken(Pos, VExpressao, False, TipoExpressao)
            If Op = "" Then
                'Fim da expressão. Retornar o ultimo resultado calculado.
                AnalisaExpressao = Resultado
            Else
                'A expressao ainda nao terminou. Proximo operador no loop para
                'ser combinado ao resultado ja calculado
                'Informar a recursiva que qualquer que seja o tipo do proximo token,
                'devera ser avaliado como expressao
                TipoToken = enumTipoToken.eTipoTokenNaoIndentificado
                If TipoExpressao = enumTipoToken.eTipoTokenOperadorBooleano Then
                    'Se ultimo operador lido for And ou Or, converter terceira parte da expressão
                    'para inteiro
                    AnalisaExpressao = AnalisaExpressao(CInt(Resultado) & " " & Mid(VExpressao, Pos), TipoToken)
                Else
                    'Se ultimo operador for diferente de And e Or, o operando na expressao seguinte
                    'deve ser uma comparacao. Assim, sempre retornar Boolean...
                    AnalisaExpressao = AnalisaExpressao(RTrim(Str(Resultado)) & Mid(VExpressao, Pos), TipoToken)
                End If
                TipoExpressao = TipoToken
            End If
        Else
            'Expressao completa entre parentesis foi obtida e resolvida pela recursiva anterior
            AnalisaExpressao = Resultado
        End If

    End Function

    Private Function ObtemValorVariavel(ByVal Variavel As String, Optional ByRef TipoToken As enumTipoToken = enumTipoToken.eTipoTokenConstanteString, Optional ByRef Erro As String = "") As Object
        'Rotina que obtem o valor de uma variável

        Dim PPar As Integer, Funcao As String, Parametros() As String
        Dim Result As Object
        Result = Nothing
        Erro = ""
        TipoToken = enumTipoToken.eTipoTokenConstanteString
        PPar = InStr(Variavel, "(")
        If PPar > 0 Then
            'Forma de chamada da Funcao: <Nome funcao>([parâmetro [, parâmetro ...]]
            Funcao = Mid(Variavel, PPar + 1, InStrRev(Variavel, ")") - PPar - 1)
            Select Case UCase(Left(Variavel, PPar - 1))
                Case "SUBSTRING"
                    Parametros = Split(Funcao, ",")
                    Dim Param1 As String
                    Param1 = AnalisaExpressao(Parametros(0))
                    If RTrim(Param1) <> "" Then
                        Result = Mid(Param1, Val(Parametros(1)), Val(Parametros(2)))
                    End If
                Case "LCASE"
                    Result = LCase(AnalisaExpressao(Funcao))
                Case "UCASE"
                    Result = UCase(AnalisaExpressao(Funcao))
                Case "ULCASE"
                    Result = UString.ULCase(AnalisaExpressao(Funcao))
                Case "LTRIM"
                    Result = LTrim(AnalisaExpressao(Funcao))
                Case "RTRIM"
                    Result = RTrim(AnalisaExpressao(Funcao))
                Case "TRIM"
                    Result = Trim(AnalisaExpressao(Funcao))
                Case "FORMAT"
                    Parametros = Split(Funcao, ",")
                    ' The format pattern is not evaluated. It is the second argument with single
                    ' quotes removed, so FORMAT(V, '0.00') uses 0.00.
                    Result = Format(AnalisaExpressao(Parametros(0)), Trim(Replace(Parametros(1), "'", "")))
                Case "LENGTH"
                    Result = Len(AnalisaExpressao(Funcao))
                    TipoToken = enumTipoToken.eTipoTokenConstanteNumerica
                Case "LEFT"
                    Parametros = Split(Funcao, ",")
                    Result = Left(AnalisaExpressao(Parametros(0)), Val(Parametros(1)))
                Case "RIGHT"
                    Parametros = Split(Funcao, ",")
                    Result = UString.Right(AnalisaExpressao(Parametros(0)), Val(Parametros(1)))
                Case "TRUNCATE"
                    Result = Val(AnalisaExpressao(Funcao))
                    TipoToken = enumTipoToken.eTipoTokenConstanteNumerica
                Case "DATANORMAL"
                    Result = UString.DataNormal(AnalisaExpressao(Funcao))
                Case "DATAINVERTIDA"
                    Result = UString.DataInvertida(AnalisaExpressao(Funcao))
                Case Else
                    Erro = "Função '" & UCase(Left(Variavel, PPar - 1)) & "' não suportada"
                    MensagemErro = Erro
                    TipoToken = enumTipoToken.eTipoTokenErro
            End Select
        Else
            Select Case Variavel
                Case "CURDATE"
                    ' retorna a data atual do computador no formato DD/MM/YYYY
                    Result = Format(Now, "dd/MM/yyyy")
                Case "CURTIME"
                    ' retorna a hora atual do computador
                    Result = Left(Now.TimeOfDay.ToString, 5)
                Case Else
                    'Rotinas que convertem Variavel em Valor (evaluate).
                    TipoToken = enumTipoToken.eTipoTokenConstanteNumerica
                    Select Case Variavel
                        Case "DAYOFMONTH" 'can be 1 – 31
                            Result = Now.Day
                        Case "DAYOFWEEK"   ' SUNDAY = 1 ; SATURDAY = 7
                            Result = Weekday(Now, FirstDayOfWeek.Sunday)
                        Case "HOUR"
                            Result = Hour(Now)
                        Case "MONTH" 'JANUARY = 1 ; DECEMBER = 12
                            Result = Month(Now)
                        Case "SECOND"
                            Result = Second(Now)
                        Case "YEAR"
                            Result = Year(Now)
                        Case Else
                            ' rotina que pode substituir este Case (eh executado se nao encontrou nada acima)
                            RaiseEvent Identificador(Variavel, Result, TipoToken)
                            If Result Is Nothing Then
                                Erro = "Variável '" & Variavel & "' não foi identificada e seu valor não pode ser obtido"
                            End If
                    End Select
            End Select
        End If
        Return Result
    End Function

    Private Function InverteSinais(ByVal Texto As String) As String
        'Troca os operadores + e - que estao fora de parenteses e de strings
        Dim I As Integer, C As String, Anterior As String, Nivel As Integer, EmString As Boolean
        Dim Saida As String
        Saida = ""
        Anterior = ""
        For I = 1 To Len(Texto)
            C = Mid(Texto, I, 1)
            If C = "'" Then
                EmString = Not EmString
            ElseIf Not EmString Then
                If C = "(" Then
                    Nivel = Nivel + 1
                ElseIf C = ")" Then
                    Nivel = Nivel - 1
                ElseIf Nivel = 0 And (C = "+" Or C = "-") And Anterior <> "" And InStr("+-*/^=<>", Anterior) = 0 Then
                    'Apenas operadores binarios; sinal de numero fica como esta
                    If C = "+" Then C = "-" Else C = "+"
                End If
            End If
            Saida = Saida & C
            If C <> " " Then Anterior = C
        Next
        Return Saida
    End Function

    Public Shared Function GetNextToken(ByRef P As Integer, ByVal VStr As String, Optional ByVal AvancaPosicao As Boolean = True, Optional ByRef TipoToken As enumTipoToken = enumTipoToken.eTipoTokenNaoIndentificado, Optional ByVal TipoTokenEsperado As enumTipoToken = enumTipoToken.eTipoTokenNaoIndentificado) As String
        'Função que extrai do string o proximo elemento de operação. Manter ao final a ultima posição
        'lida do string
        Dim Resultado As String, CPos As Integer, Atual As String, Pars As Integer
        If P > Len(VStr) Then
            Return ""
        End If
        'Pular brancos antes de expressão
        While Mid(VStr, P, 1) = " " And P < Len(VStr)
            P += 1
        End While
        If P > Len(VStr) Or VStr = "" Then 'Fim da expressao
            Return ""
        End If
        Resultado = ""
        'Inicio
        CPos = P 'guarda posição inicial antes da acumulação
        Atual = Mid(VStr, P, 1)
        ' TipoTokenEsperado is used as a Boolean here. eTipoTokenOperadorAritmetico is 0, so when
        ' an operator is expected a leading + or - stays an operator. With any other value it
        ' starts a signed number, as in "-1" when a boolean result is fed back in.
        If IsNumeric(Atual) Or (Atual = "." Or ((Atual = "-" Or Atual = "+") And TipoTokenEsperado)) Then
            'Numero
            Resultado = Resultado & Atual
            P = P + 1
            Atual = Mid(VStr, P, 1)
            Do While P <= Len(VStr)
                If IsNumeric(Atual) Or Atual = "." Then
                    Resultado = Resultado & Atual
                Else
                    Exit Do
                End If
                P = P + 1
                Atual = Mid(VStr, P, 1)
            Loop
            TipoToken = enumTipoToken.eTipoTokenConstanteNumerica
        ElseIf Atual = "'" Then
            'String
            P = P + 1
            Atual = Mid(VStr, P, 1)
            Do While P <= Len(VStr) And (Atual <> "'" Or Mid(VStr, P + 1, 1) = "'")
                Resultado = Resultado & Atual
                If Atual = "'" Then P = P + 1
                P = P + 1
                Atual = Mid(VStr, P, 1)
            Loop
            ' This skips the closing quote. A doubled quote inside a string stands for one quote.
            P = P + 1
            TipoToken = enumTipoToken.eTipoTokenConstanteString
        ElseIf Atual = "(" Then
            'Pega a expressao dentro do parenteses
            Pars = 1
            Do While Pars > 0 And P <= Len(VStr)
                Resultado = Resultado & Atual
                P = P + 1
                Atual = Mid(VStr, P, 1)
                If Atual = ")" Then
                    Pars = Pars - 1
                ElseIf Atual = "(" Then
                    Pars = Pars + 1
                End If
            Loop
            ' The loop stops before appending the closing parenthesis that brings the depth to
            ' zero, so it is added here. An unclosed "(" runs to the end of the text and still
            ' gets a ")".
            Resultado = Resultado & ")"
            P = P + 1
            TipoToken = enumTipoToken.eTipoTokenExpressao
        ElseIf InStr("+-*/^", Atual) > 0 Then
            'Simbolo
            Resultado = Atual
            P = P + 1
            TipoToken = enumTipoToken.eTipoTokenOperadorAritmetico
        ElseIf InStr("=><", Atual) > 0 Then
            Resultado = Atual
            P = P + 1
            ' Any second character from =, > or < is joined to the first. Pairs other than <>, >=,
            ' =>, <= and =< reach the evaluator's unsupported operator branch.
            If Mid(VStr, P, 1) = "=" Or Mid(VStr, P, 1) = ">" Or Mid(VStr, P, 1) = "<" Then
                Resultado = Resultado & Mid(VStr, P, 1)
                P = P + 1
            End If
            TipoToken = enumTipoToken.eTipoTokenOperadorLogico
        Else
            ' Nome de funcao, nome de variavel, nome de campo
            Do While InStr(" +^-*/().,><=", Atual) = 0 And P <= Len(VStr)
                Resultado = Resultado & Atual
                P = P + 1
                Atual = Mid(VStr, P, 1)
            Loop
            If UCase(Resultado) = "LIKE" Then
                TipoToken = enumTipoToken.eTipoTokenOperadorLogico
            ElseIf UCase(Resultado) = "AND" Or UCase(Resultado) = "OR" Then
                TipoToken = enumTipoToken.eTipoTokenOperadorBooleano
            Else
                'Se for nome da funcao, incorporar os parametros a chamada da função
                If Atual = "(" Then
                    ' The argument list is read through the parenthesis branch and appended, so
                    ' "UCASE(x)" becomes one token. A blank before "(" keeps the name and the list
                    ' apart.
                    Resultado = Resultado & GetNextToken(P, VStr)
                End If
                TipoToken = enumTipoToken.eTipoTokenFuncao
            End If
        End If

        ' CPos was taken after leading blanks were skipped, so a peek still moves P past those
        ' blanks.
        If Not AvancaPosicao Then
            P = CPos 'Retornar a posicao original
        End If
        Return Resultado
    End Function

End Class
