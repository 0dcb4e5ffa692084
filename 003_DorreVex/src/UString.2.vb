' Collects string helpers: date text conversions, title-casing, a tokenizer for SQL-like text, a
' key-based XOR, character removal, a phonetic key, quote-aware separator replacement and an age
' breakdown. GetNextToken keeps its scan position in the module-level I. Calls with P = -1
' continue where the last call stopped, and any other P restarts the scan there. StringFonetica
' builds on EliminaCaracter and on this module's Right.
Imports System.Text

Public Module UString

  ''' <summary>
  ''' Expects the year at characters 0-3, the month at 4-5 and the day at 6-7, and reorders them as
  ''' day/month/year.
  ''' </summary>
  Public Function DataNormal(ByVal dt As String) As String
    Return dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4)
  End Function

  ''' <summary>
  ''' Reads the day at 0-1, the month at 3-4 and the year at 6-9, so the characters at positions 2
  ''' and 5 are skipped whatever they are.
  ''' </summary>
  Public Function DataInvertida(ByVal dt As String) As String
    'deixa uma data na ordem ano-mes-dia (8 janeiro de 1999 = 19990108)
    Return dt.Substring(6, 4) & dt.Substring(3, 2) & dt.Substring(0, 2)
  End Function

  Public Function Right(ByVal VStr As String, ByVal Num As Integer) As String

    'P Num = numero de caracteres do Vstr começando
    '    pela ultima posição até a primeira

    If VStr = "" Or Num > VStr.Length Then
      Right = ""
    Else
      Right = VStr.Substring(Len(VStr) - Num, Num)
    End If

  End Function

  Public Function DataString(ByVal Dt As DateTime) As String
    Return Format(Dt.Day, "00") & "/" & Format(Dt.Month, "00") & "/" & Dt.Year.ToString
  End Function

  Public Function StrCLeft(ByVal Str As String, ByVal Delimitador As String) As String

    'retorna uma string contendo a subcadeia Str antes
    '   de qualquer um dos caracteres de Delimitador_
    Dim PosDelimitador As Integer

    PosDelimitador = Str.IndexOfAny(Delimitador.ToCharArray)

    If PosDelimitador <> -1 Then
      StrCLeft = Str.Substring(0, PosDelimitador)
    Else
      StrCLeft = Str
    End If

  End Function

  Public Function ULCase(ByVal Str As String) As String
    Dim X As Integer
    Dim StrCaption As StringBuilder
    Dim STR1() As String

    'retorna a string com a primeira letra maiúscula e as demais minúsculas

    If Str.TrimEnd = "" Then
      Return ""
    End If

    StrCaption = New StringBuilder
    ' Splitting on single spaces turns runs of spaces into empty entries, which the TrimEnd test
    ' drops. DE, DA, DO, DOS and one-letter words are lowercased, so 'CASA DE PEDRA' gives 'Casa
    ' de Pedra'.
    STR1 = Str.Split(" ")
    For X = 0 To STR1.Length - 1
      If STR1(X).ToUpper <> "DE" And STR1(X).ToUpper <> "DA" And STR1(X).ToUpper <> "DO" And STR1(X).ToUpper <> "DOS" And STR1(X).Length > 1 Then
        STR1(X) = UCase(STR1(X)(0)) & STR1(X).Substring(1).ToLower
      Else
        STR1(X) = STR1(X).ToLower
      End If

      If STR1(X).TrimEnd <> "" Then
        StrCaption.Append(STR1(X))
        StrCaption.Append(" ")
      End If
    Next

    If StrCaption.Length > 0 Then
      If StrCaption(StrCaption.Length - 1) = " " Then
        StrCaption.Remove(StrCaption.Length - 1, 1)
      End If
    End If

    Return StrCaption.ToString

  End Function

  ''' <summary>
  ''' Holds the scan position shared by every GetNextToken call; it persists between calls.
  ''' </summary>
  Dim I As Integer
  ''' <summary>
  ''' Skips spaces, then gathers characters until one of space , &lt; &gt; = + - * / appears outside
  ''' quotes, or until a literal closes. A separator that ended the token is cut off; unless it was
  ''' a space, the position steps back so the next call returns it. PosAtual gets the position after
  ''' the token.
  ''' </summary>
  Public Function GetNextToken(ByRef SQL As String, ByRef PosAtual As Integer, ByVal P As Integer) As String
    Dim Aspas As Boolean
    Dim Resultado As Boolean
    Dim Token As New System.Text.StringBuilder
    Dim DelimitadorInicial As String
    Dim Parentesis As Integer

    If P <> -1 Then
      I = P
    End If

    If I >= SQL.Length Then
      Return ""
    End If

    While (I < SQL.Length AndAlso SQL.Chars(I) = " "c)
      I = I + 1
    End While

    If I < SQL.Length Then

      Aspas = False
      Resultado = False
      DelimitadorInicial = "["
      Parentesis = 0

      Do
        'se estiver dentro de um parentesis, desconsidera todos os parametros...

        'verifica se eh um literal e se está dentro delimitador de literal
        If Parentesis = 0 AndAlso SQL.Chars(I) = """"c Then
          If Not Aspas Then
            Aspas = True
          Else
            Resultado = True
          End If
        ElseIf Parentesis = 0 AndAlso CStr(SQL.Chars(I)) = DelimitadorInicial Then
          If Not Aspas Then
            Aspas = True
            DelimitadorInicial = "]"
          Else
            Resultado = True
          End If
          Token.Append(SQL.Chars(I))
        ElseIf CStr(SQL.Chars(I)) = "(" Then
          Parentesis = Parentesis + 1
          Aspas = True
          Token.Append(SQL.Chars(I))
        ElseIf CStr(SQL.Chars(I)) = ")" Then
          Parentesis = Parentesis - 1
          If Parentesis = 0 Then
            Aspas = False
            Resultado = True
          End If
          If Parentesis >= 0 Then
            Token.Append(SQL.Chars(I))
          End If
        Else
          If Parentesis = 0 AndAlso CStr(SQL.Chars(I)) = "'" Then
            If Not Aspas Then
              Aspas = True
            Else
              Resultado = True
            End If
          End If
          Token.Append(SQL.Chars(I))
        End If

        I = I + 1

      Loop While I < SQL.Length AndAlso (Not Resultado AndAlso (" ,<>=+-*/".IndexOf(SQL.Chars(I - 1)) = -1 Or Aspas))

      ' A lone separator (token length 1) is kept as the token itself, so '=' returns '='. For
      ' 'a=b' the token 'a=' loses its '=' and the position moves back onto it.
      If " ,<>=+-*/".IndexOf(SQL.Chars(I - 1)) <> -1 And Token.Length > 1 Then
        Token.Remove(Token.Length - 1, 1)
        If CStr(SQL.Chars(I - 1)) <> " " Then
          I = I - 1
        End If
      End If

      PosAtual = I

      'SE FOR UM OPERADOR 'MENOR OU MAIOR', RETORNA UM DIFERENTE
      If Token.Length > 0 AndAlso CStr(Token.Chars(0)) = "<" AndAlso CStr(SQL.Chars(I)) = ">" Then
        I = I + 1
        Return ("<>")
      End If

      Return Token.ToString
    End If

    Return ""

  End Function

  Public Function GetNextToken(ByRef SQL As String, ByVal P As Integer) As String

    Dim PosAtual As Integer

    Return GetNextToken(SQL, PosAtual, P)

  End Function

  Public Function GetNextToken(ByRef SQL As String) As String

    Dim PosAtual As Integer

    Return GetNextToken(SQL, PosAtual, -1)

  End Function

  ''' <summary>
  ''' Every character of Chave is XORed into a single value C, and each character of Valor is then
  ''' XORed with that C, so the output keeps the input's length.
  ''' </summary>
  Public Function Crypt(ByVal Valor As String, ByVal Chave As String) As String

    'Uma String (CHAVE) eh usada para descriptografar o campo...

    Dim I As Integer
    Dim C As Integer
    Dim S As String
    S = ""
    C = 0

    For I = 1 To Len(Chave)
      C = C Xor Asc(Mid(Chave, I, 1))
    Next

    For I = 1 To Len(Valor)
      S = S & Chr(Asc(Mid(Valor, I, 1)) Xor C)
    Next

    Crypt = S

  End Function

  Public Function EliminaCaracter(ByVal VStr As String, ByVal CaracteresEliminar As String) As String
    Dim X As Integer
    Dim P As Integer

    For X = 0 To CaracteresEliminar.Length - 1
      Do
        P = VStr.IndexOf(CaracteresEliminar(X))
        If P <> -1 Then
          VStr = VStr.Remove(P, 1)
        End If
      Loop While P <> -1
    Next

    Return VStr

  End Function

  ''' <summary>
  ''' Builds an uppercase sound-alike key: drops connectors, punctuation and spaces, rewrites TH and
  ''' CH, collapses doubled letters, removes H, maps letters through the two tables and drops one
  ''' trailing S.
  ''' </summary>
  Public Function StringFonetica(ByVal VStr As String) As String
    Dim I As Integer
    Dim Y As String
    Dim X As Integer

    If VStr = "" Then
      StringFonetica = ""
      Exit Function
    End If

    VStr = VStr.ToUpper

    '     ELIMINA ABREVIAÇOES
    VStr = VStr.Replace(" DO ", "")
    VStr = VStr.Replace(" DA ", "")
    VStr = VStr.Replace(" DE ", "")
    VStr = VStr.Replace(" E ", "")
    VStr = VStr.Replace(" NO ", "")
    VStr = VStr.Replace(" NA ", "")

    VStr = EliminaCaracter(VStr, " .,()_-%$#@'&^!~`|\=")

    If VStr = "" Then
      StringFonetica = ""
      Exit Function
    End If

    '   Substitui letiaimos
    VStr = VStr.Replace("TH", "T")
    VStr = VStr.Replace("CH", "X")


    '    Elimina as repetições de letras
    I = 1

    While (I < VStr.Length)
      If Mid(VStr, I, 1) = Mid(VStr, I + 1, 1) Then
        VStr = Left(VStr, I) + Mid(VStr, I + 2)
      Else
        I = I + 1
      End If
    End While

    If VStr <> "H" Then
      VStr = VStr.Replace("H", "")
    End If

    '    ELIMINA OS ACENTOS PARA A LETRA 'A-E-I-O-U-H-S-Y-W-QUE SUBSTITUEM AS ACENTUADAS

    Y = "AEIOUAOOEASUIVSISACM"
    For I = 1 To VStr.Length
      ' Each character found in the second string is replaced by the one at the same position in
      ' Y; for example Ç, the 11th, becomes S.
      X = InStr("ÁÉÍÓÚÃÕÔÊÀÇÜYWZYXÂKN", Mid(VStr, I, 1))
      If (X > 0) Then
        Mid(VStr, I, 1) = Mid(Y, X, 1) 'Substitui
      End If
    Next

    '    ' ELIMINA OS 'S'
    If Right(VStr, 1) = "S" Then
      VStr = Left(VStr, Len(VStr) - 1)
    End If

    StringFonetica = VStr

  End Function

  ''' <summary>
  ''' Each character is matched against SeparadorAntigo on its own. In the quoted branch the double
  ''' quotes are dropped from the output, so 'a,"b,c",d' with ',' to ';' gives 'a;b,c;d', while the
  ''' plain Replace branch keeps everything else.
  ''' </summary>
  Public Function SubstituiSeparadorAspas(ByVal VStr As String, ByVal SeparadorAntigo As String, ByVal SeparadorNovo As String) As String

    'substitui o separador antigo que NÃO esteja dentro de aspas, por um separador
    'novo, ou seja, varre a string e substitui os separadores que não estão entre aspas...

    Dim TempStr As String
    Dim TempStr2 As String
    Dim I As Integer
    Dim Aspas As Boolean

    If VStr = "" Then
      SubstituiSeparadorAspas = ""
      Exit Function
    End If

    If VStr.IndexOf("""") <> -1 Then
      TempStr = ""
      TempStr2 = ""
      Aspas = False

      For I = 0 To VStr.Length - 1
        If VStr(I) = """" Then
          Aspas = Not Aspas
        Else
          If Not Aspas AndAlso VStr(I) = SeparadorAntigo Then
            TempStr = TempStr + (IIf(TempStr <> "", SeparadorNovo, "") + TempStr2)
            TempStr2 = ""
          Else
            TempStr2 = TempStr2 & VStr(I)
          End If
        End If
      Next I

      VStr = TempStr + (IIf(TempStr <> "", SeparadorNovo, "") + TempStr2)
    Else
      'se não tem aspas, apenas substitui o separador antigo pelo novo
      VStr = VStr.Replace(SeparadorAntigo, SeparadorNovo)
    End If

    SubstituiSeparadorAspas = VStr

  End Function

  ''' <summary>
  ''' Dt is the earlier date. The result shows years, months and days as 'Na Nm Nd' and leaves out
  ''' zero parts.
  ''' </summary>
  Public Function CalculaIdadeDMA(ByVal DataAtual As Date, ByVal Dt As Date) As String

    Dim ano, mes, dia As Integer
    Dim Idade, AnoStr As String

    Dim DiaA, MesA, AnoA As Integer
    Dim DiaN, MesN, AnoN As Integer

    If Dt.ToString = DataAtual.ToString Then
      Return "0a 0m 0d"
    End If

    DiaA = Dt.Day
    MesA = Dt.Month
    AnoA = Dt.Year

    DiaN = DataAtual.Day
    MesN = DataAtual.Month
    AnoN = DataAtual.Year

    mes = MesA
    dia = DiaA
    ano = AnoA

    'calula a diferença em dias e meses
    ano = Math.Abs(AnoN - AnoA)

    ' Take Dt at day 20 of month 5 and DataAtual at day 10 of month 3 of a later year. The year
    ' count drops by one, mes goes from -2 to 10 and then to 9, and dia is -10 plus Dt's month's
    ' 31 days, giving 21.
    If MesA > MesN Or (MesA = MesN And DiaA > DiaN) Then
      ano = ano - 1
    End If

    mes = MesN - MesA

    If mes < 0 Then
      mes = 12 - Math.Abs(mes)
      If DiaA > DiaN Then
        mes = mes - 1
      End If
    ElseIf mes = 0 And DiaA > DiaN Then
      mes = 11
    ElseIf DiaA > DiaN Then
      mes = mes - 1
    End If

    dia = DiaN - DiaA

    If dia < 0 Then
      dia = Date.DaysInMonth(AnoA, MesA) - Math.Abs(dia)
    End If

    If ano > 0 Then
      AnoStr = ano.ToString & "a"
    Else
      AnoStr = ""
    End If

    Dim MesStr As String
    If mes > 0 Then
      MesStr = " " & mes.ToString & "m"
    Else
      MesStr = ""
    End If

    Dim DiaStr As String
    If dia > 0 Then
      DiaStr = " " & dia.ToString & "d"
    Else
      DiaStr = ""
    End If

    If ano + mes + dia = 0 Then
      Return "0 dias"
    Else
      Return AnoStr & MesStr & DiaStr
    End If

  End Function

End Module
