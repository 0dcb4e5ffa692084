' Maps one patient-information record between a data row and a typed object. The DataRow
' constructor reads each column into the property of the same name, and ConverteDataTableToList
' applies it to every row of a table. The copy constructor duplicates an existing instance.
' ObtemMembros exposes the property names as strings, in declaration order, through IClasseORM.
' The name array, the properties, the column names read by the row constructor and the copy
' constructor must stay in step, so adding a field means changing all four.
Imports System.Collections.Generic

Namespace Orms
	Public Class ClasseORMInfoPaciente
		Inherits ClasseORMBase
		Implements IClasseORM

		Public Property CodPaciente As Integer
		Public Property DataConsulta As String
		Public Property NomeSegurado As String
		Public Property Matricula As String
		Public Property Validade As String
		Public Property Documento As String
		Public Property CPF As String
		Public Property EMail As String
		Public Property AlteracaoPaciente As String
		Public Property Plano As String
		Public Property SaldoFisioterapia As Short
		Public Property Saldo As Integer
		Public Property SenhaSite As String
		Public Property CartaoNacionalSaude As String
		Public Property ProfissaoPai As String
		Public Property ProfissaoMae As String
		Public Property PaiPaciente As String
		Public Property IndicacaoPaciente As String
		Public Property MaePaciente As String
		Public Property ParentescoIndicacao As String
		Public Property FoneAdicional2 As String
		Public Property TipoFoneAdicional2 As String
		Public Property ZAPFone1 As String
		Public Property ZAPFone2 As String
		Public Property ZAPFone3 As String
		Public Property FoneSMS As String
		Public Property OperadoraFone1 As String
		Public Property OperadoraFone2 As String
		Public Property OperadoraFone3 As String
		Public Property NomeSocial As String
		Public Property Filler As String

		''' <summary>
		''' With the default -1 the whole 31-name array is returned. Any other value indexes that
		''' array and yields a one-element array, so ObtemMembros(2) gives {"NomeSegurado"}. Indexes
		''' outside 0 to 30, including negatives other than -1, raise IndexOutOfRangeException.
		''' </summary>
		Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
			Dim membros As String() = {"CodPaciente", "DataConsulta", "NomeSegurado", "Matricula", "Validade", "Documento", "CPF", "EMail", "AlteracaoPaciente", "Plano", "SaldoFisioterapia", "Saldo", "SenhaSite", "CartaoNacionalSaude", "ProfissaoPai", "ProfissaoMae", "PaiPaciente", "IndicacaoPaciente", "MaePaciente", "ParentescoIndicacao", "FoneAdicional2", "TipoFoneAdicional2", "ZAPFone1", "ZAPFone2", "ZAPFone3", "FoneSMS", "OperadoraFone1", "OperadoraFone2", "OperadoraFone3", "NomeSocial", "Filler"}
			If IdxMembro = -1 Then
				Return membros
			Else
				Return {membros(IdxMembro)}
			End If
		End Function

		Public Sub New()
		End Sub

		''' <summary>
		''' Every column named here must exist in the row's table, or the indexer throws. Text
		''' columns holding DBNull become empty strings through ToString. Numeric columns go through
		''' Convert.ToInt32, which throws on DBNull, so CodPaciente, SaldoFisioterapia and Saldo
		''' must not be null.
		''' </summary>
		Public Sub New(ByVal r As DataRow)
			Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
			Me.DataConsulta = r("DataConsulta").ToString()
			Me.NomeSegurado = r("NomeSegurado").ToString()
			Me.Matricula = r("Matricula").ToString()
			Me.Validade = r("Validade").ToString()
			Me.Documento = r("Documento").ToString()
			Me.CPF = r("CPF").ToString()
			Me.EMail = r("EMail").ToString()
			Me.AlteracaoPaciente = r("AlteracaoPaciente").ToString()
			Me.Plano = r("Plano").ToString()
			' The value is converted to Integer first and then narrowed with CShort, which raises
			' OverflowException outside -32768 to 32767. A stored 40000 fails here rather than
			' being truncated.
			Me.SaldoFisioterapia = CShort(Convert.ToInt32(r("SaldoFisioterapia")))
			Me.Saldo = Convert.ToInt32(r("Saldo"))
			Me.SenhaSite = r("SenhaSite").ToString()
			Me.CartaoNacionalSaude = r("CartaoNacionalSaude").ToString()
			Me.ProfissaoPai = r("ProfissaoPai").ToString()
			Me.ProfissaoMae = r("ProfissaoMae").ToString()
			Me.PaiPaciente = r("PaiPaciente").ToString()
			Me.IndicacaoPaciente = r("IndicacaoPaciente").ToString()
			Me.MaePaciente = r("MaePaciente").ToString()
			Me.ParentescoIndicacao = r("ParentescoIndicacao").ToString()
			Me.FoneAdicional2 = r("FoneAdicional2").ToString()
			Me.TipoFoneAdicional2 = r("TipoFoneAdicional2").ToString()
			Me.ZAPFone1 = r("ZAPFone1").ToString()
			Me.ZAPFone2 = r("ZAPFone2").ToString()
			Me.ZAPFone3 = r("ZAPFone3").ToString()
			Me.FoneSMS = r("FoneSMS").ToString()
			Me.OperadoraFone1 = r("OperadoraFone1").ToString()
			Me.OperadoraFone2 = r("OperadoraFone2").ToString()
			Me.OperadoraFone3 = r("OperadoraFone3").ToString()
			Me.NomeSocial = r("NomeSocial").ToString()
			Me.Filler = r("Filler").ToString()
		End Sub

		''' <summary>
		''' Produces a separate instance with the same values, so later property changes on either
		''' object do not reach the other. Passing Nothing throws NullReferenceException on the
		''' first read.
		''' </summary>
		Public Sub New(ByVal obj As ClasseORMInfoPaciente)
			Me.CodPaciente = obj.CodPaciente
			Me.DataConsulta = obj.DataConsulta
			Me.NomeSegurado = obj.NomeSegurado
			Me.Matricula = obj.Matricula
			Me.Validade = obj.Validade
			Me.Documento = obj.Documento
			Me.CPF = obj.CPF
			Me.EMail = obj.EMail
			Me.AlteracaoPaciente = obj.AlteracaoPaciente
			Me.Plano = obj.Plano
			Me.SaldoFisioterapia = obj.SaldoFisioterapia
			Me.Saldo = obj.Saldo
			Me.SenhaSite = obj.SenhaSite
			Me.CartaoNacionalSaude = obj.CartaoNacionalSaude
			Me.ProfissaoPai = obj.ProfissaoPai
			Me.ProfissaoMae = obj.ProfissaoMae
			Me.PaiPaciente = obj.PaiPaciente
			Me.IndicacaoPaciente = obj.IndicacaoPaciente
			Me.MaePaciente = obj.MaePaciente
			Me.ParentescoIndicacao = obj.ParentescoIndicacao
			Me.FoneAdicional2 = obj.FoneAdicional2
			Me.TipoFoneAdicional2 = obj.TipoFoneAdicional2
			Me.ZAPFone1 = obj.ZAPFone1
			Me.ZAPFone2 = obj.ZAPFone2
			Me.ZAPFone3 = obj.ZAPFone3
			Me.FoneSMS = obj.FoneSMS
			Me.OperadoraFone1 = obj.OperadoraFone1
			Me.OperadoraFone2 = obj.OperadoraFone2
			Me.OperadoraFone3 = obj.OperadoraFone3
			Me.NomeSocial = obj.NomeSocial
			Me.Filler = obj.Filler
		End Sub

		''' <summary>
		''' Uses no state of the instance it is called on, so an empty one from the parameterless
		''' constructor is enough. Rows map one to one in table order, and an empty table yields an
		''' empty list. If any row fails to convert, the whole call throws and no partial list is
		''' returned.
		''' </summary>
		Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMInfoPaciente)
			Dim lista As New List(Of ClasseORMInfoPaciente)
			For Each r As DataRow In dt.Rows
				Dim ClasseORM As New ClasseORMInfoPaciente(r)
				lista.Add(ClasseORM)
			Next
			Return lista
		End Function

	End Class
End Namespace
