' Maps one medication record between a data row and a typed object, following the same pattern as
' the patient mapper: a row constructor, a copy constructor and a table-to-list conversion.
' ObtemMembros returns the 11 property names in declaration order through IClasseORM, and that
' array must match the properties and the column names read below.
Imports System.Collections.Generic

Namespace Orms
	Public Class ClasseORMMedicamentos
		Inherits ClasseORMBase
		Implements IClasseORM

		Public Property CodMedicamento As Short
		Public Property NomeMedicamento As String
		Public Property TipoMedicamento As String
		Public Property NomeComercial1 As String
		Public Property NomeComercial2 As String
		Public Property NomeComercial3 As String
		Public Property TipoUso As Short
		Public Property DoseKg As String
		Public Property Outros As String
		Public Property UsarReceituarioEspecial As String
		Public Property Descricao As String

		''' <summary>
		''' -1 returns all 11 names. Any other argument indexes the array and must lie in 0 to 10,
		''' so ObtemMembros(6) gives {"TipoUso"}.
		''' </summary>
		Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
			Dim membros As String() = {"CodMedicamento", "NomeMedicamento", "TipoMedicamento", "NomeComercial1", "NomeComercial2", "NomeComercial3", "TipoUso", "DoseKg", "Outros", "UsarReceituarioEspecial", "Descricao"}
			If IdxMembro = -1 Then
				Return membros
			Else
				Return {membros(IdxMembro)}
			End If
		End Function

		Public Sub New()
		End Sub

		''' <summary>
		''' CodMedicamento and TipoUso are read as Integer and then narrowed with CShort. DBNull in
		''' either throws InvalidCastException, and values past the Short range throw
		''' OverflowException. The remaining text columns turn DBNull into empty strings.
		''' </summary>
		Public Sub New(ByVal r As DataRow)
			Me.CodMedicamento = CShort(Convert.ToInt32(r("CodMedicamento")))
			Me.NomeMedicamento = r("NomeMedicamento").ToString()
			Me.TipoMedicamento = r("TipoMedicamento").ToString()
			Me.NomeComercial1 = r("NomeComercial1").ToString()
			Me.NomeComercial2 = r("NomeComercial2").ToString()
			Me.NomeComercial3 = r("NomeComercial3").ToString()
			Me.TipoUso = CShort(Convert.ToInt32(r("TipoUso")))
			Me.DoseKg = r("DoseKg").ToString()
			Me.Outros = r("Outros").ToString()
			Me.UsarReceituarioEspecial = r("UsarReceituarioEspecial").ToString()
			Me.Descricao = r("Descricao").ToString()
		End Sub

		Public Sub New(ByVal obj As ClasseORMMedicamentos)
			Me.CodMedicamento = obj.CodMedicamento
			Me.NomeMedicamento = obj.NomeMedicamento
			Me.TipoMedicamento = obj.TipoMedicamento
			Me.NomeComercial1 = obj.NomeComercial1
			Me.NomeComercial2 = obj.NomeComercial2
			Me.NomeComercial3 = obj.NomeComercial3
			Me.TipoUso = obj.TipoUso
			Me.DoseKg = obj.DoseKg
			Me.Outros = obj.Outros
			Me.UsarReceituarioEspecial = obj.UsarReceituarioEspecial
			Me.Descricao = obj.Descricao
		End Sub

		''' <summary>
		''' Builds one object per row, in table order, without touching this instance's own
		''' properties. An empty table gives an empty list.
		''' </summary>
		Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMMedicamentos)
			Dim lista As New List(Of ClasseORMMedicamentos)
			For Each r As DataRow In dt.Rows
				Dim ClasseORM As New ClasseORMMedicamentos(r)
				lista.Add(ClasseORM)
			Next
			Return lista
		End Function

	End Class
End Namespace
