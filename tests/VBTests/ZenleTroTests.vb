Imports Xunit
Imports ZenleTro

''' <summary>
''' Each test pins down behaviour of the ZenleTro helpers by asserting on concrete inputs and
''' outputs.
''' </summary>
Public Class ZenleTroTests
    <Fact>
    Public Sub UString_DatasEStrings()
        Assert.Equal("25/12/2024", UString.DataNormal("20241225"))
        Assert.Equal("20241225", UString.DataInvertida("25/12/2024"))
        Assert.Equal("def", UString.Right("abcdef", 3))
        Assert.Equal("", UString.Right("ab", 3))
        ' Every character of the second argument is removed wherever it occurs: dropping '-' and
        ' 'b' from "a-b-c-e" leaves "ace".
        Assert.Equal("ace", UString.EliminaCaracter("a-b-c-e", "-b"))
        ' The later date comes first: from 2023-01-01 to 2024-03-04 is 1 year, 2 months and 3
        ' days.
        Assert.Equal("1a 2m 3d", UString.CalculaIdadeDMA(New Date(2024, 3, 4), New Date(2023, 1, 1)))
        Assert.Equal("0 dias", UString.CalculaIdadeDMA(New Date(2024, 3, 4, 10, 0, 0), New Date(2024, 3, 4)))
    End Sub

    <Fact>
    Public Sub Crypt_IsItsOwnInverse()
        Dim cifrado = UString.Crypt("SENHA123", "CHAVE")
        Assert.NotEqual("SENHA123", cifrado)
        ' Applying Crypt again with the same key must restore the plain text.
        Assert.Equal("SENHA123", UString.Crypt(cifrado, "CHAVE"))
    End Sub

    <Fact>
    Public Sub StringFonetica_JoinsNamesThatSoundAlike()
        Assert.Equal(UString.StringFonetica("Luiz Thiago"), UString.StringFonetica("Luis Tiago"))
        ' Letter case and the particle "da" are expected not to change the phonetic key.
        Assert.Equal(UString.StringFonetica("Maria da Silva"), UString.StringFonetica("MARIA SILVA"))
        Assert.NotEqual(UString.StringFonetica("Maria"), UString.StringFonetica("Mario"))
    End Sub

    <Fact>
    Public Sub URandom_StaysWithinBounds()
        For i = 1 To 50
            Dim n = URandom.getRandomIntBetween(30, 50)
            ' The upper bound is exclusive, so (30, 50) yields 30 through 49.
            Assert.InRange(n, 30, 49)
            ' When both bounds are equal, the result is expected in 0..4, below the requested
            ' bound.
            Assert.InRange(URandom.getRandomIntBetween(5, 5), 0, 4)
        Next
    End Sub

    <Fact>
    Public Sub AnalisaExpressao_AvaliaAritmeticaEVariaveis()
        Dim calc As New ClasseAnalisaExpressao
        Assert.Equal(7.0, CDbl(calc.CalculaValorExpressao("1+2*3")))
        Assert.Equal(9.0, CDbl(calc.CalculaValorExpressao("(1+2)*3")))
        ' Subtraction must group left to right: (5-2)-1 gives 2, not 4.
        Assert.Equal(2.0, CDbl(calc.CalculaValorExpressao("5-2-1")))
        ' The handler supplies the value of an identifier through ByRef valor, so it must be
        ' attached before IDADE is evaluated.
        AddHandler calc.Identificador, Sub(nome As String, ByRef valor As Object, tipo As ClasseAnalisaExpressao.enumTipoToken)
                                            If nome.ToUpper() = "IDADE" Then valor = 40
                                        End Sub
        Assert.Equal(42.0, CDbl(calc.CalculaValorExpressao("IDADE+2")))
    End Sub

    <Fact>
    Public Sub GetNextToken_SplitsAnExpression()
        ' p is a 1-based position that GetNextToken advances, so successive calls walk the same
        ' string.
        Dim p As Integer = 1
        Dim tipo As ClasseAnalisaExpressao.enumTipoToken
        Assert.Equal("12", ClasseAnalisaExpressao.GetNextToken(p, "12 + abc", , tipo))
        Assert.Equal(ClasseAnalisaExpressao.enumTipoToken.eTipoTokenConstanteNumerica, tipo)
        Assert.Equal("+", ClasseAnalisaExpressao.GetNextToken(p, "12 + abc", , tipo))
        Assert.Equal("abc", ClasseAnalisaExpressao.GetNextToken(p, "12 + abc", , tipo))
        ' A bare word such as "abc" is classified as eTipoTokenFuncao.
        Assert.Equal(ClasseAnalisaExpressao.enumTipoToken.eTipoTokenFuncao, tipo)
    End Sub
End Class
