Imports ZenleTro.UIni
Imports ZenleTro.UString

#Region "Geral"
Namespace Orms
	''' <summary>
	''' Contract shared by the ORM record classes: a row state, the last error code, a record
	''' position, and a member-name query.
	''' </summary>
	Public Interface IClasseORM
		Property RowState As ClasseDataAccess.DataRowState
		Property LastError As Integer
		Property Position As Long
		Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
	End Interface
End Namespace

Public Class ClasseORMBase
	Implements Orms.IClasseORM

	''' <summary>
	''' A new record starts in the Added state until code that loads or saves it changes the state.
	''' </summary>
	Public Property RowState As ClasseDataAccess.DataRowState = ClasseDataAccess.DataRowState.Added Implements Orms.IClasseORM.RowState
	Public Property LastError As Integer Implements Orms.IClasseORM.LastError
	Public Property Position As Long Implements Orms.IClasseORM.Position

	Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements Orms.IClasseORM.ObtemMembros

	End Function

End Class

''' <summary>
''' Global state for the program: the system and data folders, the INI file path, the Btrieve
''' connection, the active user, and a lazily loaded user list.
''' </summary>
Public Module Geral

	Public DiretorioSistema As String
	Public DiretorioDados As String
	Public NomeArquivoINI As String
	Public Connection As PribeVio.BtrvConnection
	Public UsuarioAtivo As TUsuario

	Private SistemaInicializado As Boolean = False
	Private m_Usuarios As List(Of TUsuario)

	''' <summary>
	''' Call this before CarregaUsuarios or ObtemUsuario, because they read DiretorioSistema and
	''' NomeArquivoINI. For example, an empty path with no Windows INI entry gives C:\DOCTORS, then
	''' C:\DOCTORS\DOCTORS.INI and C:\DOCTORS\DADOS.
	''' </summary>
	Public Sub InicializaSistema(Optional ByVal CaminhoSistema As String = "")
		If CaminhoSistema = "" Then
			DiretorioSistema = WinINIRead("Doctors", "DiretorioSistema", "C:\DOCTORS")
		Else
			DiretorioSistema = CaminhoSistema
		End If
		NomeArquivoINI = DiretorioSistema & "\DOCTORS.INI"
		DiretorioDados = DiretorioSistema & "\DADOS"
		SistemaInicializado = True
		' The three tables are registered with their .dat files under DiretorioDados before Open
		' is called.
		Connection = New PribeVio.BtrvConnection
		Connection.AddTable("Pacientes", DiretorioDados & "\paciente.dat", TabelasDoctors.Pacientes)
		Connection.AddTable("Convenios", DiretorioDados & "\convenio.dat", TabelasDoctors.Convenios)
		Connection.AddTable("Historicos", DiretorioDados & "\historic.dat", TabelasDoctors.Historico)

		Connection.Open()
	End Sub

	''' <summary>
	''' Does nothing if InicializaSistema never created the connection.
	''' </summary>
	Public Sub FinalizaSistema()
		If Connection IsNot Nothing Then
			Connection.Close()
		End If
	End Sub

	''' <summary>
	''' The first read loads USUARIOS.INF. Later reads return the cached list without reloading it,
	''' so file changes made after that are not seen.
	''' </summary>
	Public ReadOnly Property [Usuarios] As List(Of TUsuario)
		Get
			If m_Usuarios Is Nothing Then
				CarregaUsuarios()
			End If
			Return m_Usuarios
		End Get
	End Property

	''' <summary>
	''' Each non-empty line is decrypted with Crypt, then split on commas. Lines beginning with "["
	''' after decryption are skipped. Field 0 is the user name, and field 2 is an integer flag where
	''' 0 means not a doctor and any other value means a doctor.
	''' </summary>
	Private Sub CarregaUsuarios()
		Dim FileNumber As Integer
		Dim Registro As String
		Dim ATributos() As String
		Dim Usuario As TUsuario = Nothing
		Dim Linha() As Integer
		Dim DadosMedico As String

		If m_Usuarios Is Nothing Then
			m_Usuarios = New List(Of TUsuario)
		Else
			For Each Usuario In Usuarios
				Usuario = Nothing
			Next
			m_Usuarios.Clear()
		End If
		FileNumber = FreeFile()
		Err.Clear()
		FileOpen(FileNumber, DiretorioSistema & "\USUARIOS.INF", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
		If Err.Number = 0 Then
			Do Until EOF(FileNumber)
				Registro = LineInput(FileNumber)
				If Registro <> "" Then
					Registro = Crypt(Registro, "PASSWORD")
					ATributos = Split(Registro, ",")
					If Left(Registro, 1) <> "[" Then
						Usuario = New TUsuario
						Usuario.NomeUsuario = ATributos(0).Trim
						Usuario.UsuarioMedico = Convert.ToBoolean(Convert.ToInt16(ATributos(2)))
						If Usuario.UsuarioMedico Then
							' Doctor details come from the INI "Medicos" section keyed by user
							' name, as six comma fields: full name, doctor code, info, sex,
							' specialty name and specialty code. Val turns a non-numeric code into
							' 0.
							DadosMedico = INIRead(NomeArquivoINI, "Medicos", Usuario.NomeUsuario, "")
							If DadosMedico <> "" Then
								ATributos = Split(DadosMedico, ",")
								Usuario.NomeCompleto = ATributos(0).Trim
								Usuario.CodMedico = CType(Val(ATributos(1)), Integer)
								Usuario.Info = ATributos(2).Trim
								Usuario.Sexo = ATributos(3).Trim
								Usuario.NomeEspecialidade = ATributos(4).Trim
								Usuario.Especialidade = CType(Val(ATributos(5)), Integer)
							Else
								Usuario.NomeCompleto = Usuario.NomeUsuario
							End If
						Else
							Usuario.NomeCompleto = Usuario.NomeUsuario
						End If
						m_Usuarios.Add(Usuario)
					End If
				End If
			Loop
		End If
		' FileClose takes an array of file numbers, so the single handle is wrapped in one.
		Linha = {FileNumber}
		FileClose(Linha)
	End Sub

	''' <summary>
	''' Rereads USUARIOS.INF on every call instead of using the cached Usuarios list. It compares
	''' names in uppercase on both sides, stops at the first match, and returns Nothing when no line
	''' matches.
	''' </summary>
	Public Function ObtemUsuario(ByVal Usuario As String) As TUsuario
		Dim FileNumber As Integer
		Dim Registro As String
		Dim ATributos() As String
		Dim Resultado As TUsuario = Nothing
		Dim Linha() As Integer
		Dim DadosMedico As String

		FileNumber = FreeFile()
		Usuario = Usuario.ToUpper
		Err.Clear()
		FileOpen(FileNumber, DiretorioSistema & "\USUARIOS.INF", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
		If Err.Number = 0 Then
			Do Until EOF(FileNumber)
				Registro = LineInput(FileNumber)
				If Registro <> "" Then
					Registro = Crypt(Registro, "PASSWORD")
					ATributos = Split(Registro, ",")
					If Left(Registro, 1) <> "[" Then
						If ATributos(0).ToUpper = Usuario Then
							Resultado = New TUsuario
							Resultado.NomeUsuario = ATributos(0).Trim
							Resultado.UsuarioMedico = Convert.ToBoolean(Convert.ToInt16(ATributos(2)))
							If Resultado.UsuarioMedico Then
								DadosMedico = INIRead(NomeArquivoINI, "Medicos", Resultado.NomeUsuario, "")
								If DadosMedico <> "" Then
									ATributos = Split(DadosMedico, ",")
									Resultado.NomeCompleto = ATributos(0).Trim
									Resultado.CodMedico = CType(Val(ATributos(1)), Integer)
									Resultado.Info = ATributos(2).Trim
									Resultado.Sexo = ATributos(3).Trim
									Resultado.NomeEspecialidade = ATributos(4).Trim
									Resultado.Especialidade = CType(Val(ATributos(5)), Integer)
								Else
									Resultado.NomeCompleto = Resultado.NomeUsuario
								End If
							Else
								Resultado.NomeCompleto = Resultado.NomeUsuario
							End If
							Exit Do
						End If
					End If
				End If
			Loop
		End If
		Linha = {FileNumber}
		FileClose(Linha)
		Return Resultado
	End Function

	Public Class TUsuario
		Public NomeUsuario As String
		Public NomeCompleto As String
		Public CodMedico As Integer
		Public Especialidade As Integer
		Public NomeEspecialidade As String
		Public GrupoUsuarioAtivo As String
		Public SuperUsuario As Boolean
		Public UsuarioMedico As Boolean
		Public Info As String
		Public Sexo As String
		''' <summary>
		''' Returns the login name, so lists and combo boxes that show TUsuario objects display that
		''' name.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Me.NomeUsuario
		End Function
	End Class
End Module
#End Region
