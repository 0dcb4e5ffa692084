' Turns DataTable rows into typed objects of eight properties, reading each column by the name of
' its property. ConverteDataTableToList applies the DataRow constructor to every row, and
' ObtemMembros returns the same names in declaration order, so all three must change together.
Imports System.Data
Namespace Orms
Public Class ClasseORMModeloPesquisa
    Inherits ClasseORMBase
    Implements IClasseORM
#Region "Varíaveis Públicas"                                    '*** 20160916091716 ***
	Public Property CodModeloPesquisa As Integer
	Public Property NomeModelo As String
	Public Property Status As String
	Public Property TipoModelo As Short
	Public Property FillerInt1 As Short
	Public Property FillerInt2 As Short
	Public Property FillerInt3 As Integer
	Public Property Filler As String

#End Region

#Region "Interface IClasseORM"                                  '*** 20160916091716 ***
    ''' <summary>
    ''' Index -1 returns all eight names; any other index returns a single-element array such as
    ''' {"TipoModelo"} for 3, and an index outside 0 to 7 throws IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim Membros() As String = New String(){"CodModeloPesquisa", "NomeModelo", "Status", "TipoModelo", "FillerInt1", "FillerInt2", "FillerInt3", "Filler"}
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
	''' DBNull in any of the five numeric columns makes Convert.ToInt32 throw, while DBNull in a
	''' string column becomes an empty string.
	''' </summary>
	Sub New (r As DataRow)
		Me.CodModeloPesquisa = Convert.ToInt32(r("CodModeloPesquisa"))
		Me.NomeModelo = r("NomeModelo").ToString()
		Me.Status = r("Status").ToString()
		' TipoModelo, FillerInt1 and FillerInt2 are Short, so the Int32 is narrowed on assignment
		' and a value beyond the Short range fails.
		Me.TipoModelo = Convert.ToInt32(r("TipoModelo"))
		Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))
		Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
		Me.FillerInt3 = Convert.ToInt32(r("FillerInt3"))
		Me.Filler = r("Filler").ToString()
	End Sub

    Sub New(obj As ClasseORMModeloPesquisa)
        Me.CodModeloPesquisa = obj.CodModeloPesquisa
        Me.NomeModelo = obj.NomeModelo
        Me.Status = obj.Status
        Me.TipoModelo = obj.TipoModelo
        Me.FillerInt1 = obj.FillerInt1
        Me.FillerInt2 = obj.FillerInt2
        Me.FillerInt3 = obj.FillerInt3
        Me.Filler = obj.Filler
    End Sub
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' Can be called on any instance, since it reads none of its state; a table with no rows gives
    ''' an empty list.
    ''' </summary>
    Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMModeloPesquisa)
        ConverteDataTableToList = New List(Of ClasseORMModeloPesquisa)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMModeloPesquisa(r)
            ConverteDataTableToList.Add(obj)
        Next
    End Function
#End Region
#End Region
End Class
End Namespace
