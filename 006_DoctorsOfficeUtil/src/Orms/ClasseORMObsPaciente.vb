' Turns DataTable rows with CodPaciente, UltimaAlteracao, Filler and Observacao columns into typed
' objects. ObtemMembros lists those four property names in the order the constructors assign them.
Imports System.Data

Namespace Orms
Public Class ClasseORMObsPaciente
    Inherits ClasseORMBase
    Implements IClasseORM
#Region "Varíaveis Públicas"                                    '*** 20150916111357 ***
	Public Property CodPaciente As Integer
	Public Property UltimaAlteracao As String
	Public Property Filler As String
	Public Property Observacao As String

#End Region

#Region "Interface IClasseORM"                                  '*** 20150916111357 ***
    ''' <summary>
    ''' -1 returns all four names and 3 returns {"Observacao"}; an index outside 0 to 3 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim Membros() As String = New String(){"CodPaciente", "UltimaAlteracao", "Filler", "Observacao"}
        If IdxMembro = -1 Then
            Return Membros
        Else : Return New String(){Membros(IdxMembro)}
        End If
    End Function
#End Region

#Region "Métodos Públicos"                                      '*** 20150916111357 ***
#Region "Construtores"
    Sub New()
	End Sub

	''' <summary>
	''' Only CodPaciente goes through Convert.ToInt32, so DBNull there throws while DBNull in the
	''' other three columns becomes an empty string.
	''' </summary>
	Sub New (r As DataRow)
		Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
		Me.UltimaAlteracao = r("UltimaAlteracao").ToString()
		Me.Filler = r("Filler").ToString()
		Me.Observacao = r("Observacao").ToString()
	End Sub

    Sub New(obj As ClasseORMObsPaciente)
        Me.CodPaciente = obj.CodPaciente
        Me.UltimaAlteracao = obj.UltimaAlteracao
        Me.Filler = obj.Filler
        Me.Observacao = obj.Observacao
    End Sub
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' An empty table gives an empty list; a row missing any of the four columns throws
    ''' ArgumentException.
    ''' </summary>
    Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMObsPaciente)
        ConverteDataTableToList = New List(Of ClasseORMObsPaciente)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMObsPaciente(r)
            ConverteDataTableToList.Add(obj)
        Next
    End Function
#End Region
#End Region
End Class
End Namespace
