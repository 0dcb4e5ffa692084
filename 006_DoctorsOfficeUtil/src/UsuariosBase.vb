Imports System
Imports System.Collections


''' <summary>
''' Loads users from a text file, decoding each line with Crypt, skipping empty lines and lines
''' starting with "[", and splitting the rest into comma fields for name, doctor flag and superuser
''' flag. For each user, doctor details come from the "Medicos" section of an INI file, keyed by the
''' name. The lookups by index, by name or by doctor code all scan the ArrayList filled here, so
''' CarregaUsuarios must run first, on an instance built with the file path.
''' </summary>
Public Class UsuariosBase

	Public Enum TipoUsuario

		Usuarios
		Medicos
		UsuariosComuns
		MedicoCompleto
		Especialidades

	End Enum

	Protected ListaUsuarios As New ArrayList
	Private Pos As Short
	Private Path As String

	Public Sub New()

	End Sub

	Public Sub New(ByVal ArquivoUsuarios As String)

		Path = ArquivoUsuarios
	End Sub

	Public Sub CarregaUsuarios()

		Dim sr As New System.IO.StreamReader(Path)
		Try
		Dim Linha As String
		Dim Temp As Usuario
		Dim temp2() As String
        Dim temp3() As String
        Dim S1 As String
        Dim Tam As Integer

        ' S1 is a 255-space buffer that the API writes into, and Tam is the number of characters
        ' written, so only the first Tam characters are split.
        S1 = New String(" ", 255)

		Linha = sr.ReadLine
		Do While Linha IsNot Nothing
			Linha = Crypt(Linha, "PASSWORD")

			' Field 1 is never read; fields 2 and 3 go through CInt into Booleans, so 0 gives
			' False and any other number gives True.
			If Linha.Length > 0 AndAlso Linha.Chars(0) <> "[" Then
				temp2 = Linha.Split(",")
				Temp = New Usuario
				With Temp
					.Nome = temp2(0).ToString
					.Medico = CInt(temp2(2))
					.SuperUsuario = CInt(temp2(3))
					Tam = GetPrivateProfileString("Medicos", .Nome, "", S1, 255, "c:\doctors\doctors.ini")
					' A missing key returns the empty default, so Tam is 0 and the doctor fields
					' stay unset; otherwise five comma fields are expected.
					If Tam > 0 Then
                        temp3 = S1.Substring(0, Tam).Split(",")
						.NomeCompleto = temp3(0)
						.CodMedico = temp3(1)
						.Sexo = temp3(2)
						.InfoAdicionais = temp3(3)
						.Especialidade = temp3(4)
					End If
				End With
				ListaUsuarios.Add(Temp)
			End If
			Linha = sr.ReadLine
		Loop
		Finally
			sr.Close()
		End Try

	End Sub

	Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
			 ByVal SectionName As String, _
			 ByVal KeyName As String, _
			 ByVal strDefault As String, _
			 ByVal ReturnedString As String, _
			 ByVal StringSize As Integer, _
			 ByVal FileName As String _
	) As Integer

	ReadOnly Property UsuarioAtual() As Usuario
		Get
			Return CType(ListaUsuarios(Pos), Usuario)
		End Get
	End Property

	Default ReadOnly Property Item(ByVal Indice As Integer) As Usuario
		Get
			Return CType(ListaUsuarios(Indice), Usuario)
		End Get
	End Property

	''' <summary>
	''' Both sides are upper-cased, so "ana" matches "ANA"; the first match wins, and no match gives
	''' Nothing.
	''' </summary>
	Default ReadOnly Property Item(ByVal NomeUsuario As String) As Usuario
		Get
			NomeUsuario = NomeUsuario.ToUpper
			Dim i As Integer
			For i = 0 To ListaUsuarios.Count - 1
				If CType(ListaUsuarios(i), Usuario).Nome.ToUpper = NomeUsuario Then
					Return CType(ListaUsuarios(i), Usuario)
				End If
			Next
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Users without INI data keep CodMedico 0, so looking up code 0 can return one of them.
	''' </summary>
	Public Function ObtemMedico(ByVal CodMedico As Short) As Usuario

		Dim i As Integer
		For i = 0 To ListaUsuarios.Count - 1
			If CType(ListaUsuarios(i), Usuario).CodMedico = CodMedico Then
				Return CType(ListaUsuarios(i), Usuario)
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' The key collapses to one value by XORing all its character codes, and each character of
	''' Valor is XORed with that value; applying it twice restores the text.
	''' </summary>
	Private Function Crypt(ByVal Valor As String, ByVal Chave As String) As String

		Dim jChave As Short = 0
		Dim c As Short
        Dim k, l As Short
        Dim NovoValor As String
		k = Len(Chave)
		For c = 1 To k
			jChave = jChave Xor Asc(Mid(Chave, c, 1))
		Next c

		NovoValor = ""
		l = Len(Valor)
		For c = 1 To l
			NovoValor = NovoValor & Chr(Asc(Mid(Valor, c, 1)) Xor jChave)
		Next

		Return NovoValor

	End Function

End Class

Public Class Usuario

	Public Nome As String
	Public NomeCompleto As String
	Public CodEspecialidade As Short
	Public Especialidade As String
	Public SuperUsuario As Boolean
	Public Medico As Boolean
    Public Sexo As Char
    Public InfoAdicionais As String
    Public CodMedico As Short
	Public Grupo As String

	Public Overrides Function ToString() As String
		Return Nome
	End Function

End Class
