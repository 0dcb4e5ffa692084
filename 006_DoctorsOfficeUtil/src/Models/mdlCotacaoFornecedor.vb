Namespace Models
''' <summary>
''' Groups what a supplier quotation needs in one object: the clinic's name, address, phones and
''' email, the quotation header, the supplier, the quoted items, and a material lookup keyed by
''' integer code.
''' </summary>
Public Class mdlCotacaoFornecedor
	Public Property ClinicaNome As String
	Public Property ClinicaEndereco As String
	Public Property ClinicaFone1 As String
	Public Property ClinicaFone2 As String
	Public Property ClinicaEmail As String
	Public Property HeaderCotacao As DoctorsOffice.Util.Orms.ClasseORMCotacao
	Public Property Fornecedor As DoctorsOffice.Util.Orms.ClasseORMFornecedores
	Public Property ItensCotacao As List(Of mdlCotacaoItem)
	Public Property ListMaterial As Dictionary(Of Integer, String)

End Class

''' <summary>
''' One quoted line: the requested and offered quantities of one material, with its pricing fields,
''' delivery term and general observation.
''' </summary>
Public Class mdlCotacaoItem
	Public Property IDSeq As Integer
	Public Property CodCotacao As Integer
	Public Property CodFornecedor As Integer
	Public Property CodMaterial As Integer
	Public Property QtdSolicitada As Single
	Public Property Unidade As String
	Public Property QtdOfertada As Single
	Public Property VlPorUnidade As Single
	Public Property Acrescimo As Single
	Public Property Frete As Single
	Public Property Desconto As Single
	Public Property Prazo As Int16
	Public Property ValorFinal As Single
	Public Property CodObsGeral As Integer
	Public Property Observacoes As String

	Public Sub New()
	End Sub

	''' <summary>
	''' Maps a DataRow by column name. Each numeric column goes through Convert, so a DBNull or
	''' missing column makes the constructor throw, with no default.
	''' </summary>
	Public Sub New(ByVal r As System.Data.DataRow)
		With Me
			.IDSeq = Convert.ToInt32(r("IDSeq"))
			.CodCotacao = Convert.ToInt32(r("CodCotacao"))
			.CodFornecedor = Convert.ToInt32(r("CodFornecedor"))
			.CodMaterial = Convert.ToInt32(r("CodMaterial"))
			.QtdSolicitada = Convert.ToSingle(r("QtdSolicitada"))
			.Unidade = r("Unidade").ToString
			.QtdOfertada = Convert.ToSingle(r("QtdOfertada"))
			.VlPorUnidade = Convert.ToSingle(r("VlPorUnidade"))
			.Acrescimo = Convert.ToSingle(r("Acrescimo"))
			.Frete = Convert.ToSingle(r("Frete"))
			.Desconto = Convert.ToSingle(r("Desconto"))
			' Prazo is read as Int32 and then narrowed with CShort, so a value outside
			' -32768..32767 throws OverflowException instead of being truncated.
			.Prazo = CShort(Convert.ToInt32(r("Prazo")))
			.ValorFinal = Convert.ToSingle(r("ValorFinal"))
			.CodObsGeral = Convert.ToInt32(r("CodObsGeral"))
			' The observation text comes from a joined column named "OBSGERAL.Obs". If that column
			' is missing or unreadable, Observacoes falls back to an empty string instead of
			' failing the whole row.
			Try
				.Observacoes = r("OBSGERAL.Obs").ToString.Trim
			Catch ex As Exception
				.Observacoes = ""
			End Try
		End With
	End Sub

	''' <summary>
	''' Must be called on an instance, although it uses no instance state. It builds one item per
	''' row in table order, and an empty table gives an empty list.
	''' </summary>
	Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of mdlCotacaoItem)
		Dim res As New List(Of mdlCotacaoItem)
		Dim item As mdlCotacaoItem
		For Each row As DataRow In dt.Rows
			item = New mdlCotacaoItem(row)
			res.Add(item)
		Next
		Return res
	End Function

End Class
End Namespace
