' Turns DataTable rows into typed objects of twelve properties, one of them CodModeloPesquisa, the
' same field name used by ClasseORMModeloPesquisa. The DataRow constructor,
' ConverteDataTableToList and ObtemMembros all rely on column names matching property names, which
' ObtemMembros lists in declaration order.
Imports System.Data
Namespace Orms
Public Class ClasseORMModeloPesquisaItem
    Inherits ClasseORMBase
    Implements IClasseORM
#Region "Varíaveis Públicas"                                    '*** 20160916091716 ***
	Public Property CodItemPesquisa As Integer
	Public Property CodModeloPesquisa As Integer
	Public Property DescPergunta As String
	Public Property PerguntaSimplificada As String
	Public Property Tipo As Short
	Public Property RespostaObrigatoria As String
	Public Property ListaOpcoes As String
	Public Property Status As String
	Public Property FillerInt1 As Short
	Public Property FillerInt2 As Short
	Public Property FillerInt3 As Integer
	Public Property Filler As String

#End Region

#Region "Interface IClasseORM"                                  '*** 20160916091716 ***
    ''' <summary>
    ''' Index -1 returns all twelve names and 4 returns {"Tipo"}; an index outside 0 to 11 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim Membros() As String = New String(){"CodItemPesquisa", "CodModeloPesquisa", "DescPergunta", "PerguntaSimplificada", "Tipo", "RespostaObrigatoria", "ListaOpcoes", "Status", "FillerInt1", "FillerInt2", "FillerInt3", "Filler"}
        If IdxMembro = -1 Then
            Return Membros
        Else : Return New String(){Membros(IdxMembro)}
        End If
    End Function
#End Region

#Region "Métodos Públicos"                                      '*** 20160916091716 ***
#Region "Construtores"
    Sub New()
	End Sub

	''' <summary>
	''' Six columns pass through Convert.ToInt32, so DBNull in any of them throws, whereas the
	''' string columns turn DBNull into an empty string; a missing column throws ArgumentException.
	''' </summary>
	Sub New (r As DataRow)
		Me.CodItemPesquisa = Convert.ToInt32(r("CodItemPesquisa"))
		Me.CodModeloPesquisa = Convert.ToInt32(r("CodModeloPesquisa"))
		Me.DescPergunta = r("DescPergunta").ToString()
		Me.PerguntaSimplificada = r("PerguntaSimplificada").ToString()
		' Tipo, FillerInt1 and FillerInt2 are Short; the Int32 is narrowed on assignment, so
		' values outside -32768 to 32767 fail.
		Me.Tipo = Convert.ToInt32(r("Tipo"))
		Me.RespostaObrigatoria = r("RespostaObrigatoria").ToString()
		Me.ListaOpcoes = r("ListaOpcoes").ToString()
		Me.Status = r("Status").ToString()
		Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))
		Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
		Me.FillerInt3 = Convert.ToInt32(r("FillerInt3"))
		Me.Filler = r("Filler").ToString()
	End Sub

    ''' <summary>
    ''' The copied strings are immutable, so the new item shares no mutable state with its source.
    ''' </summary>
    Sub New(obj As ClasseORMModeloPesquisaItem)
        Me.CodItemPesquisa = obj.CodItemPesquisa
        Me.CodModeloPesquisa = obj.CodModeloPesquisa
        Me.DescPergunta = obj.DescPergunta
        Me.PerguntaSimplificada = obj.PerguntaSimplificada
        Me.Tipo = obj.Tipo
        Me.RespostaObrigatoria = obj.RespostaObrigatoria
        Me.ListaOpcoes = obj.ListaOpcoes
        Me.Status = obj.Status
        Me.FillerInt1 = obj.FillerInt1
        Me.FillerInt2 = obj.FillerInt2
        Me.FillerInt3 = obj.FillerInt3
        Me.Filler = obj.Filler
    End Sub
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' Produces one item per row, in row order, without reading the instance it is called on.
    ''' </summary>
    Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMModeloPesquisaItem)
        ConverteDataTableToList = New List(Of ClasseORMModeloPesquisaItem)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMModeloPesquisaItem(r)
            ConverteDataTableToList.Add(obj)
        Next
    End Function
#End Region
#End Region
End Class
End Namespace
