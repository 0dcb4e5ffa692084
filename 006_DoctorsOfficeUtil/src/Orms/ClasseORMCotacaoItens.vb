' Maps rows of a table whose twenty columns are named in ObtemMembros to typed objects, following
' the same pattern as ClasseORMCotacao. The DataRow constructor reads each column under its
' property's name. The copy constructor duplicates an object field by field.
' ConverteDataTableToList builds one object per row of a DataTable.
Imports System.Data.Common
Imports DoctorsOffice.Util.Base

Namespace Orms
Public Class ClasseORMCotacaoItens
    Inherits ClasseORMBase
     Public Property IDSeq As Integer
     Public Property GUID As String
     Public Property CodCotacao As Integer
     Public Property CodFornecedor As Integer
     Public Property CodMaterial As Integer
     Public Property QtdSolicitada As Single
     Public Property Unidade As String
     Public Property QtdOfertada As Single
     Public Property VlPorUnidade As Single
     Public Property Imposto As Single
     Public Property Acrescimo As Single
     Public Property Frete As Single
     Public Property Desconto As Single
     Public Property Prazo As Int16
     ''' <summary>
     ''' Read from its own column rather than computed from VlPorUnidade, Imposto, Acrescimo, Frete
     ''' or Desconto. Changing those properties does not update it.
     ''' </summary>
     Public Property ValorFinal As Single
     Public Property CodObsGeral As Integer
     Public Property Versao As Int16
     Public Property Filler As String
     Public Property FillerInt As Integer
     Public Property FillerSingle As Single

    ''' <summary>
    ''' With the default -1 all twenty names come back in declaration order. An index such as 13
    ''' returns {"Prazo"}. Anything outside 0 to 19 other than -1 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        Dim Membros As String() = New String(19) {"IDSeq", "GUID", "CodCotacao", "CodFornecedor", "CodMaterial", "QtdSolicitada", "Unidade", _
            "QtdOfertada", "VlPorUnidade", "Imposto", "Acrescimo", "Frete", _
            "Desconto", "Prazo", "ValorFinal", "CodObsGeral", "Versao", "Filler", _
            "FillerInt", "FillerSingle" _
        }

        If Not IdxMembro = -1 Then
            Return New String(0) {Membros(IdxMembro)}
        Else
            Return Membros
        End If
    End Function

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Each listed column must be present. DBNull in a text column yields an empty string, but in a
    ''' numeric column Convert throws InvalidCastException. The Single fields hold about seven
    ''' significant digits, so longer amounts are rounded on reading.
    ''' </summary>
    Public Sub New(r As DataRow)
        IDSeq = Convert.ToInt32(r("IDSeq"))
        GUID = r("GUID").ToString()
        CodCotacao = Convert.ToInt32(r("CodCotacao"))
        CodFornecedor = Convert.ToInt32(r("CodFornecedor"))
        CodMaterial = Convert.ToInt32(r("CodMaterial"))
        QtdSolicitada = Convert.ToSingle(r("QtdSolicitada"))
        Unidade = r("Unidade").ToString()
        QtdOfertada = Convert.ToSingle(r("QtdOfertada"))
        VlPorUnidade = Convert.ToSingle(r("VlPorUnidade"))
        Imposto = Convert.ToSingle(r("Imposto"))
        Acrescimo = Convert.ToSingle(r("Acrescimo"))
        Frete = Convert.ToSingle(r("Frete"))
        Desconto = Convert.ToSingle(r("Desconto"))
        ' Prazo, like Versao below, is Int16, so the Int32 read must fit between -32768 and 32767
        ' or the assignment fails.
        Prazo = Convert.ToInt32(r("Prazo"))
        ValorFinal = Convert.ToSingle(r("ValorFinal"))
        CodObsGeral = Convert.ToInt32(r("CodObsGeral"))
        Versao = Convert.ToInt32(r("Versao"))
        Filler = r("Filler").ToString()
        FillerInt = Convert.ToInt32(r("FillerInt"))
        ' This column is named FillerSingle, while ClasseORMCotacao reads FillerFloat, so the two
        ' tables do not share filler column names.
        FillerSingle = Convert.ToSingle(r("FillerSingle"))
    End Sub
    ''' <summary>
    ''' Field-by-field copy. With only value types and immutable strings, the new object shares no
    ''' mutable state with obj. Passing Nothing throws NullReferenceException on the first read.
    ''' </summary>
    Public Sub New(obj As ClasseORMCotacaoItens)
        IDSeq = obj.IDSeq
        GUID = obj.GUID
        CodCotacao = obj.CodCotacao
        CodFornecedor = obj.CodFornecedor
        CodMaterial = obj.CodMaterial
        QtdSolicitada = obj.QtdSolicitada
        Unidade = obj.Unidade
        QtdOfertada = obj.QtdOfertada
        VlPorUnidade = obj.VlPorUnidade
        Imposto = obj.Imposto
        Acrescimo = obj.Acrescimo
        Frete = obj.Frete
        Desconto = obj.Desconto
        Prazo = obj.Prazo
        ValorFinal = obj.ValorFinal
        CodObsGeral = obj.CodObsGeral
        Versao = obj.Versao
        Filler = obj.Filler
        FillerInt = obj.FillerInt
        FillerSingle = obj.FillerSingle
    End Sub

    ''' <summary>
    ''' Independent of the instance it is called on. It gives one object per row in row order and an
    ''' empty list for an empty table. If any row fails conversion, the call throws and returns
    ''' nothing.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMCotacaoItens)
        Dim LstRetorno As New List(Of ClasseORMCotacaoItens)
        For Each drCotacaoItens As DataRow In dt.Rows
            Dim objCotacaoItens As New ClasseORMCotacaoItens(drCotacaoItens)
            LstRetorno.Add(objCotacaoItens)
        Next
        Return LstRetorno
    End Function
End Class
End Namespace
