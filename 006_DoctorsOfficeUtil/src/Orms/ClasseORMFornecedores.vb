' Maps a supplier record between a DataRow and typed properties covering contact, address,
' last-purchase and account data, and lists the property names as strings. Data enters through the
' DataRow constructor, which ConverteDataTableToList calls once per row in table order. The copy
' constructor duplicates an instance property by property. ObtemMembros gives the names in the
' same order as the property declarations, either as a full array or one at a time by index.
Namespace Orms
Public Class ClasseORMFornecedores
    Inherits ClasseORMBase

    Public Property CodFornecedor As Short
    Public Property NomeFornecedor As String
    Public Property Endereco As String
    Public Property Cidade As String
    Public Property Estado As String
    Public Property CEP As String
    Public Property EMail1 As String
    Public Property EMail2 As String
    Public Property Contato As String
    Public Property Fone1 As String
    Public Property Fone2 As String
    Public Property Fone3 As String
    Public Property Tipo As String
    Public Property DtUltimaCompra As String
    Public Property ValorUltimaCompra As Single
    Public Property CodContaPrincipal As Integer
    Public Property CodContaSecundaria As Integer
    Public Property DescricaoLancamento As String
    Public Property CGC As String
    Public Property InscricaoEstadual As String
    Public Property Filler As String
    Public Property Obs As String

    ''' <summary>
    ''' With the default -1 the full array comes back; any other index yields a one-element array,
    ''' for example 0 gives {"CodFornecedor"}, and an out-of-range index raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String()
        Dim ListaMembros() As String =
            {
                "CodFornecedor",
                "NomeFornecedor",
                "Endereco",
                "Cidade",
                "Estado",
                "CEP",
                "EMail1",
                "EMail2",
                "Contato",
                "Fone1",
                "Fone2",
                "Fone3",
                "Tipo",
                "DtUltimaCompra",
                "ValorUltimaCompra",
                "CodContaPrincipal",
                "CodContaSecundaria",
                "DescricaoLancamento",
                "CGC",
                "InscricaoEstadual",
                "Filler",
                "Obs"
            }

        If IdxMembro = -1 Then
            Return ListaMembros
        End If

        Return New String() {ListaMembros(IdxMembro)}
    End Function

    Sub New()

    End Sub

    ''' <summary>
    ''' Convert calls throw on DBNull, so the numeric columns must hold values, whereas ToString
    ''' turns DBNull into an empty string for the text columns. Every named column must exist in the
    ''' row, or the indexer throws.
    ''' </summary>
    Sub New(r As DataRow)
        ' CodFornecedor is Short, so the Int32 from Convert is narrowed, and a value outside
        ' -32768..32767 raises OverflowException.
        CodFornecedor = Convert.ToInt32(r("CodFornecedor"))
        NomeFornecedor = r("NomeFornecedor").ToString
        Endereco = r("Endereco").ToString
        Cidade = r("Cidade").ToString
        Estado = r("Estado").ToString
        CEP = r("CEP").ToString
        EMail1 = r("EMail1").ToString
        EMail2 = r("EMail2").ToString
        Contato = r("Contato").ToString
        Fone1 = r("Fone1").ToString
        Fone2 = r("Fone2").ToString
        Fone3 = r("Fone3").ToString
        Tipo = r("Tipo").ToString
        ' The date is kept as text; if the column holds a DateTime, the string follows the current
        ' culture's format.
        DtUltimaCompra = r("DtUltimaCompra").ToString
        ValorUltimaCompra = Convert.ToSingle(r("ValorUltimaCompra"))
        CodContaPrincipal = Convert.ToInt32(r("CodContaPrincipal"))
        CodContaSecundaria = Convert.ToInt32(r("CodContaSecundaria"))
        DescricaoLancamento = r("DescricaoLancamento").ToString
        CGC = r("CGC").ToString
        InscricaoEstadual = r("InscricaoEstadual").ToString
        Filler = r("Filler").ToString
        Obs = r("Obs").ToString
    End Sub

    Sub New(obj As ClasseORMFornecedores)
        CodFornecedor = obj.CodFornecedor
        NomeFornecedor = obj.NomeFornecedor
        Endereco = obj.Endereco
        Cidade = obj.Cidade
        Estado = obj.Estado
        CEP = obj.CEP
        EMail1 = obj.EMail1
        EMail2 = obj.EMail2
        Contato = obj.Contato
        Fone1 = obj.Fone1
        Fone2 = obj.Fone2
        Fone3 = obj.Fone3
        Tipo = obj.Tipo
        DtUltimaCompra = obj.DtUltimaCompra
        ValorUltimaCompra = obj.ValorUltimaCompra
        CodContaPrincipal = obj.CodContaPrincipal
        CodContaSecundaria = obj.CodContaSecundaria
        DescricaoLancamento = obj.DescricaoLancamento
        CGC = obj.CGC
        InscricaoEstadual = obj.InscricaoEstadual
        Filler = obj.Filler
        Obs = obj.Obs
    End Sub

    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMFornecedores)
        Dim recs As New List(Of ClasseORMFornecedores)

        Dim t As ClasseORMFornecedores
        ' An empty table yields an empty list; the method reads no state of the instance it is
        ' called on.
        For Each r As DataRow In dt.Rows
            t = New ClasseORMFornecedores(r)
            recs.Add(t)
        Next

        Return recs
    End Function
End Class
End Namespace
