' Maps one attribute record between a DataRow and a typed object with nineteen public properties.
' The DataRow constructor builds one object from a row, and ConverteDataTableToList applies it to
' each row of a table. ObtemMembros returns the property names as strings in declaration order, so
' callers can reach members by position. The copy constructor duplicates all nineteen values.
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports DoctorsOffice.Util.Orms

Namespace Orms
Public Class  ClasseORMAtributo
Inherits ClasseORMBase
Implements IClasseORM


#Region "Propriedades"
	Public Property CodAtributo as Integer
	Public Property TipoAtributo as Short
	Public Property TipoMascara as Short
	Public Property Mascara as String
	Public Property Maximo as Single
	Public Property Minimo as Single
	Public Property CorForaDeFaixa as Single
	Public Property CorDeFrente as Single
	Public Property ValoresGravados as String
	Public Property ObrigaListaValores as Short
	Public Property NomeAtributo as String
	Public Property Formula as String
	Public Property Filler as String
	Public Property FillerInt1 as Short
	Public Property FillerInt2 as Short
	Public Property FillerInt3 as Short
	Public Property FillerLong1 as Single
	Public Property FillerLong2 as Single
	Public Property FillerLong3 as Single
#End Region


	''' <summary>
	''' With the default -1 the full name array is returned. Any other value gives a one-element
	''' array, so 3 gives {"Mascara"}. An index outside 0 to 18 raises IndexOutOfRangeException.
	''' </summary>
	Public Function ObtemMembros(Optional IdxMembro as Integer = -1) as String() _
		Implements IClasseORM.ObtemMembros
		Dim Membros() as String = {"CodAtributo", "TipoAtributo", "TipoMascara", "Mascara", "Maximo", "Minimo", "CorForaDeFaixa", "CorDeFrente", "ValoresGravados", "ObrigaListaValores", "NomeAtributo", "Formula", "Filler", "FillerInt1", "FillerInt2", "FillerInt3", "FillerLong1", "FillerLong2", "FillerLong3"}
		If IdxMembro = -1 Then Return Membros
		Return {Membros(IdxMembro)}
	End Function


#Region "Construtores"
	Public Sub New()
	End Sub

	''' <summary>
	''' String columns are read with ToString, so a DBNull there becomes an empty string. A DBNull
	''' in a numeric column makes the Convert call throw.
	''' </summary>
	Public Sub New(r as DataRow)
		CodAtributo = Convert.ToInt32(r("CodAtributo"))
		' Short columns are read as Int32 and then narrowed, so a stored value outside -32768 to
		' 32767 raises OverflowException.
		TipoAtributo = CShort(Convert.ToInt32(r("TipoAtributo")))
		TipoMascara = CShort(Convert.ToInt32(r("TipoMascara")))
		Mascara = r("Mascara").ToString
		Maximo = Convert.ToSingle(r("Maximo"))
		Minimo = Convert.ToSingle(r("Minimo"))
		CorForaDeFaixa = Convert.ToSingle(r("CorForaDeFaixa"))
		CorDeFrente = Convert.ToSingle(r("CorDeFrente"))
		ValoresGravados = r("ValoresGravados").ToString
		ObrigaListaValores = CShort(Convert.ToInt32(r("ObrigaListaValores")))
		NomeAtributo = r("NomeAtributo").ToString
		Formula = r("Formula").ToString
		Filler = r("Filler").ToString
		FillerInt1 = CShort(Convert.ToInt32(r("FillerInt1")))
		FillerInt2 = CShort(Convert.ToInt32(r("FillerInt2")))
		FillerInt3 = CShort(Convert.ToInt32(r("FillerInt3")))
		FillerLong1 = Convert.ToSingle(r("FillerLong1"))
		FillerLong2 = Convert.ToSingle(r("FillerLong2"))
		FillerLong3 = Convert.ToSingle(r("FillerLong3"))
	End Sub

	''' <summary>
	''' Every member is a value type or an immutable string, so the copy shares no changeable state
	''' with obj.
	''' </summary>
	Public Sub New(obj as ClasseORMAtributo)
		CodAtributo = obj.CodAtributo
		TipoAtributo = obj.TipoAtributo
		TipoMascara = obj.TipoMascara
		Mascara = obj.Mascara
		Maximo = obj.Maximo
		Minimo = obj.Minimo
		CorForaDeFaixa = obj.CorForaDeFaixa
		CorDeFrente = obj.CorDeFrente
		ValoresGravados = obj.ValoresGravados
		ObrigaListaValores = obj.ObrigaListaValores
		NomeAtributo = obj.NomeAtributo
		Formula = obj.Formula
		Filler = obj.Filler
		FillerInt1 = obj.FillerInt1
		FillerInt2 = obj.FillerInt2
		FillerInt3 = obj.FillerInt3
		FillerLong1 = obj.FillerLong1
		FillerLong2 = obj.FillerLong2
		FillerLong3 = obj.FillerLong3
	End Sub
#End Region


	''' <summary>
	''' Rows are converted in table order, and an empty table gives an empty list. The method reads
	''' no instance state.
	''' </summary>
	Public Function ConverteDataTableToList(dt as DataTable) as List (of ClasseORMAtributo)
		Dim l as New List (of ClasseORMAtributo)
		For Each r as DataRow in dt.Rows
			l.Add(New ClasseORMAtributo(r))
		Next
		Return l
	End Function


End Class
End Namespace
