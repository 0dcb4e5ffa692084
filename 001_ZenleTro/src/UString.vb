Public Module UString
    ''' <summary>
    ''' Retorna uma data no formato dd/mm/aaaa a partir de uma data formatada 
    ''' no formato aaaammdd
    ''' </summary>
    ''' <param name="dt">uma data no formato aaaammdd</param>
    ''' <returns>dd/mm/aaaa</returns>
    Public Function DataNormal(ByVal dt As String) As String
        Return dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4)
    End Function

    ''' <summary>
    ''' Retorna uma data no formato yyyymmdd (para inserção no banco) a partir de uma 
    ''' data formatada no formato dd/mm/yyyy
    ''' </summary>
    ''' <param name="dt">uma data no formato dd/mm/yyyy</param>
    ''' <returns>data no formato yyyymmdd</returns>
    Public Function DataInvertida(ByVal dt As String) As String
        Return dt.Substring(6, 4) & dt.Substring(3, 2) & dt.Substring(0, 2)
    End Function

    ''' <summary>
    ''' Retorna os caracteres das posições da direita até o número 
    ''' de digitos que se deseja.
    ''' </summary>
    ''' <param name="VStr">O texto a ser cortado</param>
    ''' <param name="Num">O número de chars que se deseja retornar</param>
    ''' <returns>String com os chars da direita</returns>
    Public Function Right(ByVal VStr As String, ByVal Num As Integer) As String
        If VStr = "" Or Num > VStr.Length Then
            Return ""
        Else
            Return VStr.Substring(Len(VStr) - Num, Num)
        End If
    End Function
    ''' <summary>
    ''' Converte uma data em uma string no formato DD/MM/yyyy
    ''' </summary>
    ''' <param name="Dt">A data a ser convertida</param>
    ''' <returns>String com a data no formato DD/MM/yyyy</returns>
    Public Function DataString(ByVal Dt As Date) As String
        Return Format(Dt.Day, "00") & "/" & Format(Dt.Month, "00") & "/" & Dt.Year.ToString
    End Function

    ''' <summary>
    ''' Dada uma lista de chars (Limite), varre o String VStr de trás para a frente até encontrar um dos chars da Lista
    ''' e retorna o que consegue varrer
    ''' </summary>
    ''' <param name="VStr">A String a ser varrida</param>
    ''' <param name="Limite">O Limitador da varredura. A string posterior a ele será extraída</param>
    ''' <returns>String até o Limite</returns>
    Public Function StrCRight(ByVal VStr As String, ByVal Limite As String) As String
        Dim J As Integer
        Dim Str As String = ""
        Dim NSpc As Integer = 0

        For J = VStr.Length To 1 Step -1
            If InStr(Limite, Mid(VStr, J, 1)) > 0 Then
                Str = Right(VStr, NSpc)
                Exit For
            End If
            NSpc += 1
        Next

        If Str = "" Then : Str = VStr : End If
        Return Str
    End Function

    ''' <summary>
    ''' Retorna o que consegue varrer em Str até encontrar um dos caracteres no Delimitador
    ''' </summary>
    ''' <param name="Str">A string a ser varrida</param>
    ''' <param name="Delimitador">As chars de limitador</param>
    ''' <returns>Uma string anterior ao token encontrado</returns>
    Public Function StrCLeft(ByVal Str As String, ByVal Delimitador As String) As String
        Dim n As Integer = Str.IndexOfAny(Delimitador.ToCharArray)
        If n <> -1 Then
            Return Str.Substring(0, n)
        End If
        Return Str
    End Function

    ''' <summary>
    ''' Faz o uppercase da primeira letra de cada palavra
    ''' </summary>
    ''' <param name="Str">O String a ser convertido</param>
    ''' <returns>string com cada palavra com o primeiro char maiusculo</returns>
    ''' <remarks>Cuida para que o strings DE, DA, DO, 
    ''' e DOS não seja convertido</remarks>
    Public Function ULCase(ByVal Str As String) As String
        Dim wBuffer As System.Text.StringBuilder
        Dim Si() As String

        If Str.TrimEnd() = "" Then : Return "" : End If

        wBuffer = New System.Text.StringBuilder

        Si = Str.Split(" ")
        For I As Integer = 0 To Si.Length - 1
            If Si(I).ToUpper <> "DE" And Si(I).ToUpper <> "DA" And _
               Si(I).ToUpper <> "DO" And Si(I).ToUpper <> "DOS" And Si(I).Length > 1 Then
                Si(I) = UCase(Si(I)(0)) & Si(I).Substring(1).ToLower
            Else
                Si(I) = Si(I).ToLower
            End If
            If Si(I).TrimEnd <> "" Then
                wBuffer.Append(Si(I))
                wBuffer.Append(" ")
            End If
        Next

        If wBuffer.Length > 0 AndAlso wBuffer(wBuffer.Length - 1) = " " Then
            wBuffer.Remove(wBuffer.Length - 1, 1)
        End If

        Return wBuffer.ToString
    End Function

    ''' <summary>
    ''' Caracter de aspas duplas
    ''' </summary>
    Private Const cAspasDuplas As Char = Chr(34)

    ''' <summary>
    ''' Retorna um a Palavra seguinte a um SQL
    ''' </summary>
    ''' <param name="SQL">O SQL a ser varrido</param>
    ''' <param name="PosAtual">Um Inteiro que passa a variável que quer receber a sua posição atual no SQL</param>
    ''' <param name="P">A posição de onde iniciar a busca da palavra</param>
    ''' <param name="Finalizadores">Os caracteres que limitarão o token retornado</param>
    ''' <returns>Uma String com o Próximo Token encontrado no SQL</returns>
    ''' <remarks>
    ''' ShortDescription:This function is well know in the VB world as GetNextToken. It has
    ''' the purpose of parsing a code string and return the next token. 
    ''' LastEdit:03/04/2011
    ''' </remarks>
    Public Function GetNextToken(ByRef SQL As String, ByRef PosAtual As Integer, ByVal P As Integer, ByVal Finalizadores As String) As String
        Dim wBuffer As System.Text.StringBuilder
        Dim Start As Boolean
        Static I As Integer

        wBuffer = New System.Text.StringBuilder

        Dim Aspas As Boolean = False
        Dim FimAspas As Boolean = False
        Dim CharQueFechaAspas As String = "["

        Dim parenCount As Integer = 0   'represents how many parentesis are open

        If P <> -1 Then
            I = P
        End If

        'Is I reached the end of string?
        If I >= SQL.Length Then
            Return ""
        End If
        If Finalizadores = "" Then
            Finalizadores = " ,<>=+-*/"
        End If
        While I < SQL.Length AndAlso SQL(I) = " "
            I += 1
        End While

        'After remove all spaces, if I reached the end, the string it is either empty or filled with only spaces.
        If I >= SQL.Length Then
            Return ""
        End If
        Start = False

        Do
            'If it is quoted, we arrived at the start quote, then we read the string up until reach the end quote
            If parenCount = 0 AndAlso SQL(I) = "'"c Then
                'Se Já começou ou não a ler a String
                If Start = False Then
                    Start = True
                    Aspas = True
                Else
                    FimAspas = True
                    Aspas = False
                End If
                wBuffer.Append(SQL.Chars(I))
                'Checks if it is a double quote char
            ElseIf Aspas = False AndAlso (parenCount = 0 AndAlso SQL.Chars(I) = cAspasDuplas) Then
                If Start = False Then
                    Start = True
                Else
                    'Concluiu a leitura do nome do Parâmetro
                    FimAspas = True
                End If
                'Check if it is a bracket
            ElseIf Aspas = False AndAlso (parenCount = 0 AndAlso SQL.Chars(I) = CharQueFechaAspas) Then
                If Start = False Then
                    Start = True
                    CharQueFechaAspas = "]"
                Else
                    'Concluiu a leitura do nome do Parâmetro
                    FimAspas = True
                End If
                wBuffer.Append(SQL.Chars(I))
                'Check if it is begin of parentesis and check if it is not a quoted string
            ElseIf SQL.Chars(I) = "("c AndAlso (Start = False Or parenCount > 0) Then
                parenCount += 1
                Start = True
                wBuffer.Append(SQL.Chars(I))
                'Check if it is a closing parentesis
            ElseIf SQL.Chars(I) = ")"c AndAlso (Start = False Or parenCount > 0) Then
                parenCount -= 1
                If parenCount = 0 Then
                    Start = False
                    FimAspas = True
                End If
                'If it is not the last parentesis append it
                If Not parenCount < 0 Then
                    wBuffer.Append(SQL.Chars(I))
                End If
            Else
                wBuffer.Append(SQL.Chars(I))
                'If the current char isnt a quotation, just append
            End If
            I += 1
        Loop While I < SQL.Length AndAlso FimAspas = False AndAlso (Finalizadores.IndexOf(SQL(I - 1)) = -1 Or Start)
        'Here, the substring has been extracted to the string buffer
        If Finalizadores.IndexOf(SQL(I - 1)) <> -1 And wBuffer.Length > 1 Then
            wBuffer.Remove(wBuffer.Length - 1, 1)
            If SQL(I - 1) <> " "c Then
                I -= 1
            End If
        End If
        PosAtual = I
        If wBuffer.Length > 0 AndAlso wBuffer(0) = "<" AndAlso I < SQL.Length AndAlso SQL(I) = ">" Then
            I += 1
            Return "<>"
        End If
        Return wBuffer.ToString()
    End Function

    Public Function GetNextToken(ByRef SQL As String, ByRef PosAtual As Integer, ByVal P As Integer) As String
        Return GetNextToken(SQL, PosAtual, P, "")
    End Function

    Public Function GetNextToken(ByRef SQL As String, ByVal P As Integer) As String
        Return GetNextToken(SQL, 0, P, "")
    End Function

    Public Function GetNextToken(ByRef SQL As String) As String
        Return GetNextToken(SQL, 0, -1, "")
    End Function

    Public Function GetNextToken(ByRef SQL As String, ByVal Finalizadores As String) As String
        Return GetNextToken(SQL, 0, -1, Finalizadores)
    End Function

    ''' <summary>
    ''' Encripta um Valor, dada uma Chave
    ''' </summary>
    ''' <param name="Valor">O valor a ser criptografado</param>
    ''' <param name="Chave">A Chave de Codificação</param>
    ''' <returns>Valor Criptografado (ou Valor Descriptografado se já estiver criptografado)</returns>
    Public Function Crypt(ByVal Valor As String, ByVal Chave As String) As String
        Dim Str As String
        Dim Num, I As Integer

        Num = 0
        For I = 1 To Len(Chave)
            Num = Num Xor Asc(Mid(Chave, I, 1))
        Next I
        Str = ""
        For I = 1 To Len(Valor)
            Str = Str & Chr(Asc(Mid(Valor, I, 1)) Xor Num)
        Next I
        Return Str
    End Function

    ''' <summary>
    ''' Elimina do String VStr a lista de caracteres contidos em CaracteresEliminar
    ''' </summary>
    ''' <param name="VStr">String onde se precisa eliminar os caracteres</param>
    ''' <param name="CaracteresEliminar">String com um array de caracteres que serão eliminados da string</param>
    ''' <returns>Uma string VStr sem os caracteres de CaracteresEliminar</returns>
    Public Function EliminaCaracter(ByVal VStr As String, ByVal CaracteresEliminar As String) As String
        Dim J As Integer
        For J = 0 To CaracteresEliminar.Length - 1
            Dim Pos As Integer
            Pos = VStr.IndexOf(CaracteresEliminar.Chars(J))
            While Pos <> -1
                VStr = VStr.Remove(Pos, 1)
                Pos = VStr.IndexOf(CaracteresEliminar.Chars(J))
            End While
        Next
        Return VStr
    End Function

    ''' <summary>
    ''' Converte uma string em sua forma fonética
    ''' </summary>
    ''' <param name="VStr">A string que se deseja em forma fonética</param>
    ''' <returns>Uma string fonética</returns>
    Public Function StringFonetica(ByVal VStr As String) As String
        If VStr = "" Then
            Return ""
        End If

        VStr = VStr.ToUpper

        VStr = VStr.Replace(" DO ", "")
        VStr = VStr.Replace(" DA ", "")
        VStr = VStr.Replace(" DE ", "")
        VStr = VStr.Replace(" E ", "")
        VStr = VStr.Replace(" NO ", "")
        VStr = VStr.Replace(" NA ", "")

        VStr = EliminaCaracter(VStr, " .,()_-%$#@'&^!~`|\=")

        If VStr = "" Then
            Return ""
        End If

        VStr = VStr.Replace("TH", "T")
        VStr = VStr.Replace("CH", "X")

        Dim I As Integer
        Dim PosChar As Integer
        Dim Car As String
        Dim ID As String

        I = 1
        Do While I < VStr.Length
            If Mid(VStr, I, 1) = Mid(VStr, I + 1, 1) Then
                VStr = Left(VStr, I) + Mid(VStr, I + 2)
            Else
                I += 1
            End If
        Loop

        If VStr <> "H" Then
            VStr = VStr.Replace("H", "")
        End If

        ID = "AEIOUAOOEASUIVSISACM"
        I = 1
        While I <= VStr.Length
            Car = Mid(VStr, I, 1)
            PosChar = InStr("ÁÉÍÓÚÃÕÔÊÀÇÜYWZYXÂKN", Car)
            If PosChar > 0 Then
                Mid(VStr, I, 1) = Mid(ID, PosChar, 1)
            End If
            I += 1
        End While

        If Right(VStr, 1) = "S" Then
            VStr = Left(VStr, Len(VStr) - 1)
        End If
        Return VStr
    End Function

    ''' <summary>
    ''' Substitue o parâmetro antigo pelo Novo String
    ''' </summary>
    ''' <param name="VStr">A String a ser processada</param>
    ''' <param name="SeparadorAntigo">O separador Antigo que existe entre os parâmetros, excluindo os contidos nas aspas</param>
    ''' <param name="SeparadorNovo">O separador Novo que passará a separar os parâmetros, excluindo os contidos nas aspas</param>
    ''' <returns>Uma string com o separador antigo trocado pelo separador novo</returns>
    Public Function SubstituiSeparadorAspas(ByVal VStr As String, ByVal SeparadorAntigo As String, ByVal SeparadorNovo As String) As String
        Dim Values As String
        Dim I As Integer
        Dim DentroAspas As Boolean
        Dim Buffer As String

        If VStr = "" Then : Return "" : End If

        If VStr.IndexOf(""""c) <> -1 Then

            Values = ""
            Buffer = ""
            DentroAspas = False

            For I = 0 To VStr.Length - 1
                If VStr.Chars(I) = """"c Then
                    DentroAspas = Not DentroAspas
                ElseIf DentroAspas = False AndAlso VStr.Chars(I) = SeparadorAntigo Then
                    'Se não está dentro de um nome de tabela ou campo dentro de AspasDuplas, começa a remontar o Parâmetro
                    Values += IIf(Values <> "", SeparadorNovo, "") + Buffer
                    Buffer = ""
                Else
                    Buffer += VStr.Chars(I)
                End If
            Next
            Values += IIf(Values <> "", SeparadorNovo, "") + Buffer
            VStr = Values
        Else
            VStr = VStr.Replace(SeparadorAntigo, SeparadorNovo)
        End If
        Return VStr
    End Function

    ''' <summary>
    ''' Calcula a idade de uma pessoa no formato 1a 2m 3d onde A
    ''' é o número de anos, M é o número de meses e D é o número
    ''' de dias
    ''' </summary>
    ''' <param name="DataAtual">A data de hoje</param>
    ''' <param name="Dt">A data de nascimento</param>
    ''' <returns>Uma string com a Idade no formato 1a 2m 3d</returns>
    Public Function CalculaIdadeDMA(ByVal DataAtual As Date, ByVal Dt As Date) As String
        If Dt.ToString = DataAtual.ToString Then
            Return "0a 0m 0d"
        End If
        'Declara e inicializa as variáveis pontos
        Dim Sdia As String, _
            Sano As String, _
            Smes As String, _
            Dia As Integer = Dt.Day, _
            Me1 As Integer = Dt.Month, _
            Ano As Integer = Dt.Year, _
            Dia1 As Integer = DataAtual.Day, _
            Me2 As Integer = DataAtual.Month, _
            Ano2 As Integer = DataAtual.Year
        'Substitui estas variáveis pontos temporariamente para fazer o calculo da quantidade de dias no mês especificado
        Dim TM1 As Integer = Me1, _
            TDia As Integer = Dia, _
            TAno As Integer = Ano

        Ano = Math.Abs(Ano2 - Ano)
        'Se o mês ou o dia se tornar negativo, então o tempo se mede em anos
        If Me1 > Me2 Or (Me1 = Me2 And Dia > Dia1) Then
            Ano -= 1
        End If

        Me1 = Me2 - Me1
        If Me1 < 0 Then
            Me1 = 12 - Math.Abs(Me1)
            If Dia > Dia1 Then
                Me1 -= 1
            End If
        ElseIf Me1 = 0 And Dia > Dia1 Then
            Me1 = 11
        ElseIf Dia > Dia1 Then
            Me1 -= 1
        End If

        Dia = Dia1 - Dia

        If Dia < 0 Then
            Dia = Date.DaysInMonth(TAno, TM1) - Math.Abs(Dia)
        End If

        If Ano > 0 Then
            Sano = Ano.ToString & "a"
        Else
            Sano = ""
        End If

        If Me1 > 0 Then
            Smes = " " & Me1.ToString & "m"
        Else
            Smes = ""
        End If

        If Dia > 0 Then
            Sdia = " " & Dia.ToString & "d"
        Else
            Sdia = ""
        End If

        If Ano + Me1 + Dia = 0 Then
            Return "0 dias"
        End If
        Return Sano + Smes + Sdia
    End Function

    Public Function GetNumCharsFromString(ByVal Texto As String, ByVal NumChars As Integer) As String
        If Texto.Length >= NumChars Then
            Return Texto.Substring(0, NumChars)
        End If
        Return Texto
    End Function

    ''' <summary>
    ''' Simplesmente trunca uma string para um tamanho máximo 
    ''' específico 
    ''' </summary>
    Public Function TruncaString(ByVal str As String, ByVal maxLength As Integer) As String
        If String.IsNullOrEmpty(str) Then Return str
        Return str.Substring(0, Math.Min(str.Length, maxLength))
    End Function
End Module
